Option Compare Text
Imports System.ComponentModel
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports System.Drawing.Drawing2D
Public Class ctlGraphicProperties
    Inherits System.Windows.Forms.UserControl
    Implements Tools.IConfigureToolbars, Tools.IMapTranslation

    Public Event InvalidateMap()
    Public Event ModifiedNamedStyles()

#Region " member variables "
    ''' <summary>
    ''' Maps each dash-style name shown in cboDashStyle to itself. StringDictionary keys are
    ''' case-insensitive, and a name missing from it yields Nothing, which matches none of the
    ''' comparisons in GetDashStyle or cboDashStyle_SelectedIndexChanged.
    ''' </summary>
    Private hshDashStyles As New Collections.Specialized.StringDictionary
    Private LineDashStyle As System.Drawing.Drawing2D.DashStyle
    ''' <summary>
    ''' Style captured by the property painter button. It is cloned again for each object it is
    ''' pasted onto, so pasted objects never share this instance or each other's copy.
    ''' </summary>
    Private ChangeGraphicStyleProperties As GraphicObjects.SMGraphicStyle = New GraphicObjects.SMGraphicStyle
    ''' <summary>
    ''' Single context menu reused by the named-styles button; AddNamedStylesMenuItems clears and
    ''' refills it, and AddNamedStyle appends to it.
    ''' </summary>
    Private namedStylesMenu As System.Windows.Forms.ContextMenu = New System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Arms the property painter: btnPropertyPainter_Click sets it, and the next SelectionChanged
    ''' with a non-empty selection consumes it and clears it.
    ''' </summary>
    Private bStylePropertyCopy As Boolean = False
    ''' <summary>
    ''' While False, cboDashStyle_SelectedIndexChanged ignores changes, so setting the combo from a
    ''' selected object does not write the dash style back onto the selection.
    ''' </summary>
    Private bDashStyleCB As Boolean = True
    ''' <summary>
    ''' True in normal use. It is set False only while code loads numUDTextHeight from a
    ''' selected text, so that loading does not rebuild that text's font.
    ''' </summary>
    Private bTextHeightUD As Boolean = True
    ''' <summary>
    ''' Set False around each programmatic change of cboLayers.Text and back to True afterwards.
    ''' </summary>
    Private bPropertyComboLayer As Boolean = True
    Private bPropertyCombo As Boolean
    ''' <summary>
    ''' Holds the icons loaded by InitGraphicImages; the buttons' ImageIndex values are positions in
    ''' this list.
    ''' </summary>
    Private lGraphicIcons As ImageList = New ImageList
    ''' <summary>
    ''' Text last read from, or entered for, a text graphic in btnTextProperties_Click.
    ''' </summary>
    Private smtext As String
    Private dPropsImageMapHeight As Single

#End Region

#Region " Events "
    ''' <summary>
    ''' Holds the current vertex mode and the last published edit mode; WithEvents wires
    ''' HandlePublishMapEditMode and HandleVertexModeChanged to its events.
    ''' </summary>
    Public WithEvents m_MapEditModeMGR As New GraphicObjects.MapEditModeMGR
    ''' <summary>
    ''' One dialog instance, reused for every edit of named styles; its ModifiedNamedStyles event is
    ''' handled further down.
    ''' </summary>
    Private WithEvents m_frmNamedStyles As New frmNamedStyles
    ''' <summary>
    ''' Assigning this WithEvents field through CurrentSMapSurface detaches the SelectionChanged and
    ''' ModifiedViews handlers from the previous surface and attaches them to the new one.
    ''' </summary>
    Private WithEvents m_SMapSurface As SMapControls.MapSurface
    Private WithEvents m_cboLayers As SurveyorGraphics.Controls.ctlLayerCombo

#End Region

    ''' <summary>
    ''' Most handlers pass caught exceptions here, under this control's name.
    ''' </summary>
    Private m_ExHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlGraphicProperties")

#Region " constructors "
    Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try

            ' The names must match the strings compared in GetDashStyle and
            ' cboDashStyle_SelectedIndexChanged and the ones written to cboDashStyle.Text when a
            ' style is loaded.
            Me.hshDashStyles.Add("Solid", "Solid")
            Me.hshDashStyles.Add("Dash", "Dash")
            Me.hshDashStyles.Add("Dot", "Dot")
            Me.hshDashStyles.Add("DashDot", "DashDot")
            Me.hshDashStyles.Add("DashDotDot", "DashDotDot")
            Me.hshDashStyles.Add("Custom", "Custom")
            Me.InitGraphicImages()
            ' Line width shows two decimals, steps by 0.1 and stays within 0 to 1000. A style
            ' whose LineWidth lies outside that range makes the Value assignment in
            ' SetPropertyToolControlsFromGraphicProperties throw.
            Me.numUDLineWidth.DecimalPlaces = 2
            Me.numUDLineWidth.Increment = New Decimal(0.1)
            Me.numUDTextHeight.DecimalPlaces = 1
            Me.numUDTextHeight.Increment = New Decimal(0.1)
            Me.numUDLineWidth.Minimum = 0
            Me.numUDLineWidth.Maximum = 1000
            ' HandleVertexModeButtonClick switches on these command strings. btnAddPoint has its
            ' own handler, so its command is never matched there.
            Me.btnPoint.Command = "Poly Vertex Mode"
            Me.btnSegment.Command = "Poly Segment Mode"
            Me.btnAddPoint.Command = "Poly Add Vertex"
            ' The vertex-mode buttons and the convert button are wired here rather than with
            ' Handles clauses.
            AddHandler Me.btnPoint.Click, AddressOf Me.HandleVertexModeButtonClick
            AddHandler Me.btnSegment.Click, AddressOf Me.HandleVertexModeButtonClick
            AddHandler btnConverToPath.Click, AddressOf Me.ConvertToPath
            AddHandler Me.btnAddPoint.Click, AddressOf Me.HandleAddVertexModeButtonClick

        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the add-vertex mode: from AddPoint it goes back to None, and from None, SegmentMode
    ''' or VertexMode it switches to AddPoint. The buttons are recolored at once, and the new mode
    ''' is published through m_MapEditModeMGR. A sender that is not a ctlCommandButton is ignored.
    ''' </summary>
    Private Sub HandleAddVertexModeButtonClick(ByVal sender As Object, _
  ByVal e As System.EventArgs)
        Try

            If TypeOf (sender) Is SurveyorGraphics.Controls.ctlCommandButton Then
                Dim cb As SurveyorGraphics.Controls.ctlCommandButton = CType(sender, SurveyorGraphics.Controls.ctlCommandButton)
                Select Case Me.m_MapEditModeMGR.CurrentVertexMode
                    Case Tools.eVertexMode.AddPoint
                        Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.None
                    Case Tools.eVertexMode.None
                        Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.AddPoint
                    Case Tools.eVertexMode.SegmentMode
                        Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.AddPoint
                    Case Tools.eVertexMode.VertexMode
                        Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.AddPoint
                End Select
                Me.SetButtonColors()
                Me.m_MapEditModeMGR.PublishGlobalVertexModeChange(Me, m_MapEditModeMGR.CurrentVertexMode)
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Asks the current surface to ConvertToPath and repaints it. When the last mode published by
    ''' m_MapEditModeMGR is ReadOnly, the click does nothing.
    ''' </summary>
    Private Sub ConvertToPath(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Me.m_MapEditModeMGR.LastPublishedEditMode = Tools.eMapHostApplicationMode.ReadOnly Then

            Else
                Me.CurrentSMapSurface.ConvertToPath()
                Me.CurrentSMapSurface.Invalidate()
            End If

        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Takes the layer combo and map surface from another smgopcontrol. The surface setter assigns
    ''' a WithEvents field, so this also moves the SelectionChanged and ModifiedViews handlers onto
    ''' that surface.
    ''' </summary>
    Public Sub InitToolbar(ByRef smgc As smgopcontrol)
        Try
            Me.cboLayers = smgc.cboLayers
            Me.CurrentSMapSurface = smgc.CurrentSMapSurface
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region " button click events "
    ''' <summary>
    ''' Initialize Graphic Images for buttons.  Using resources.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub InitGraphicImages()
        Dim j As Integer, gbmp As Icon, iIcons As Integer
        Dim a As Reflection.Assembly, aN As String
        Dim strList() As String
        Dim s As System.IO.Stream

        Try
            a = System.Reflection.Assembly.GetExecutingAssembly
            aN = a.GetName.Name.ToString
            ' Scans every embedded resource name. Under Option Compare Text the Like patterns
            ' match regardless of case, and any name ending in one of the three icon suffixes is
            ' loaded and added to lGraphicIcons.
            strList = a.GetManifestResourceNames
            For j = 0 To strList.GetUpperBound(0)
                ' If two resources end with the same suffix, both icons are added and the button
                ' keeps the index of the later one.
                If strList(j) Like "*.textproperties.ico" Then
                    s = a.GetManifestResourceStream(strList(j))
                    gbmp = New Icon(s)
                    lGraphicIcons.Images.Add(gbmp)
                    ' iIcons counts the icons added so far, so iIcons - 1 is the index of the one
                    ' just added. For example, if the named-styles icon is found first and the
                    ' text-properties icon second, they get indexes 0 and 1.
                    iIcons = iIcons + 1
                    If Not (gbmp Is Nothing) Then
                        Me.btnTextProperties.ImageList = lGraphicIcons
                        Me.btnTextProperties.ImageIndex = iIcons - 1
                    End If
                ElseIf strList(j) Like "*.namedstyles.ico" Then
                    s = a.GetManifestResourceStream(strList(j))
                    gbmp = New Icon(s)
                    lGraphicIcons.Images.Add(gbmp)
                    iIcons = iIcons + 1
                    If Not (gbmp Is Nothing) Then
                        Me.btnNamedStyles.ImageList = Me.lGraphicIcons
                        Me.btnNamedStyles.ImageIndex = iIcons - 1
                    End If
                ElseIf strList(j) Like "*.propertypainter.ico" Then
                    s = a.GetManifestResourceStream(strList(j))
                    gbmp = New Icon(s)
                    lGraphicIcons.Images.Add(gbmp)
                    iIcons = iIcons + 1
                    If Not (gbmp Is Nothing) Then
                        Me.btnPropertyPainter.ImageList = Me.lGraphicIcons
                        Me.btnPropertyPainter.ImageIndex = iIcons - 1
                    End If
                End If
            Next
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Layer combo used to pick the layer for styles built from the controls. It may be Nothing, in
    ''' which case GetGraphicProperties and AddNamedStyle fall back to other layers.
    ''' </summary>
    Public Property cboLayers() As SurveyorGraphics.Controls.ctlLayerCombo
        Get
            Return Me.m_cboLayers
        End Get
        Set(ByVal value As SurveyorGraphics.Controls.ctlLayerCombo)
            Me.m_cboLayers = value
        End Set
    End Property

    Private Sub SMMapObjects_SelectionChanged(ByVal SelectionCollection As Tools.SMSelection)
    End Sub
    ''' <summary>
    ''' Builds a fresh style from the controls' current values. Only fill, fill color, line color,
    ''' line width, text height, layer and dash style are read; every other member keeps what New
    ''' SMGraphicStyle gives it. On any failure the error is reported and a style built with the
    ''' default style name is returned instead.
    ''' </summary>
    Private Function GetGraphicProperties() As GraphicObjects.SMGraphicStyle
        Dim tmpGOS As GraphicObjects.SMGraphicStyle = New GraphicObjects.SMGraphicStyle
        Try
            tmpGOS.Fill = Me.chkBoxFill.Checked
            tmpGOS.FillColor = Me.btnFillColor.BackColor
            tmpGOS.LineColor = Me.btnLineColor.BackColor
            tmpGOS.LineWidth = Me.numUDLineWidth.Value
            tmpGOS.TextHeight = Me.numUDTextHeight.Value

            ' Without a combo the layer is the database's active layer, or system layer "0" when
            ' there is none. With a combo, its text is looked up first among the site's user
            ' layers, then among the system layers, and "0" is the last resort.
            If Me.cboLayers Is Nothing Then
                If Not Me.CurrentSMapSurface.ActiveSite.Database.ActiveLayer Is Nothing Then
                    tmpGOS.Layer = Me.CurrentSMapSurface.ActiveSite.Database.ActiveLayer
                Else
                    tmpGOS.Layer = Database.SMDB.SystemLayers("0")
                End If
            Else
                If cboLayers.SelectedIndex = -1 Then

                    If Not Me.CurrentSMapSurface.ActiveSite.Database.ActiveLayer Is Nothing Then
                        tmpGOS.Layer = Database.SMDB.SystemLayers("0")
                    Else
                        tmpGOS.Layer = Database.SMDB.SystemLayers("0")
                    End If
                Else
                    ' A lookup that throws also falls back to layer "0" instead of failing the
                    ' whole style.
                    Try
                        If Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Contains(cboLayers.Text) Then
                            tmpGOS.Layer = Me.CurrentSMapSurface.ActiveSite.Database.UserLayers(cboLayers.Text)
                        ElseIf Database.SMDB.SystemLayers.Contains(cboLayers.Text) Then
                            tmpGOS.Layer = Database.SMDB.SystemLayers(cboLayers.Text)
                        Else
                            tmpGOS.Layer = Database.SMDB.SystemLayers("0")
                        End If
                    Catch ex As Exception
                        tmpGOS.Layer = Database.SMDB.SystemLayers("0")
                    End Try
                End If
            End If
            Dim dsDS As Drawing2D.DashStyle = GetDashStyle()
            tmpGOS.DashStyle = dsDS
            Return tmpGOS
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
            Return New GraphicObjects.SMGraphicStyle(Tools.SMDeclarations.SYSTEM_STYLENAME_DEFAULTSTYLE)
        End Try
    End Function
    ''' <summary>
    ''' Turns the combo's selected name into a DashStyle, and gives Solid when nothing is selected
    ''' or an error occurs. A selected name that is not a key of hshDashStyles yields Nothing, which
    ''' matches no branch, so DSStyle keeps its default of zero, which is DashStyle.Solid.
    ''' </summary>
    Private Function GetDashStyle() As DashStyle
        Try
            Dim DSStyle As DashStyle
            If Not Me.cboDashStyle.SelectedIndex = -1 Then
                Dim cDS As String
                cDS = Me.hshDashStyles.Item(Me.cboDashStyle.SelectedItem.ToString)
                If cDS = "Solid" Then
                    DSStyle = DashStyle.Solid
                ElseIf cDS = "Dash" Then
                    DSStyle = DashStyle.Dash
                ElseIf cDS = "Dot" Then
                    DSStyle = DashStyle.Dot
                ElseIf cDS = "DashDot" Then
                    DSStyle = DashStyle.DashDot
                ElseIf cDS = "DashDotDot" Then
                    DSStyle = DashStyle.DashDotDot
                ElseIf cDS = "Custom" Then
                    DSStyle = DashStyle.Custom
                End If
                Return DSStyle
            Else
                Return DashStyle.Solid
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
            Return DashStyle.Solid
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the named-styles menu on every click so it lists the site's current styles, then
    ''' shows it over the button. When the button has no menu yet and there is no surface, nothing
    ''' is shown.
    ''' </summary>
    Private Sub btnNamedStyles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNamedStyles.Click

        Try
            If Not Me.btnNamedStyles.ContextMenu Is Nothing Then
                Me.AddNamedStylesMenuItems()
                Me.btnNamedStyles.ContextMenu.Show(Me.btnNamedStyles, Me.btnNamedStyles.Location)
            Else
                Me.AddNamedStylesMenuItems()
                If Not Me.btnNamedStyles.ContextMenu Is Nothing Then
                    Me.btnNamedStyles.ContextMenu.Show(Me.btnNamedStyles, Me.btnNamedStyles.Location)
                End If
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' First half of the property painter. With exactly one object selected, a clone of its style
    ''' is kept in ChangeGraphicStyleProperties and bStylePropertyCopy is armed. The paste happens
    ''' in m_SMapSurface_SelectionChanged when the user next selects something. Any other selection
    ''' count leaves the painter state as it was.
    ''' </summary>
    Private Sub btnPropertyPainter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPropertyPainter.Click
        Try
            If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count = 1 Then
                Dim tmpGOS As GraphicObjects.SMGraphicStyle = Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet(0).GraphicProperties
                ' Cloning keeps later in-place edits to the source object's style from changing
                ' the copied one.
                Me.ChangeGraphicStyleProperties = CType(tmpGOS.Clone, GraphicObjects.SMGraphicStyle)
                Me.bStylePropertyCopy = True
            Else
                Return
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Gives every selected text graphic a new bold font of the same face at the chosen size,
    ''' records the height in CurrentGraphicProperties even when nothing is selected, and repaints.
    ''' For example, choosing 12.5 while a text graphic in an 8-point font is selected replaces its
    ''' font with a 12.5-point bold font of the same name.
    ''' </summary>
    Private Sub numUDTextHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numUDTextHeight.ValueChanged
        Dim tgos As GraphicObjects.SMGraphicObject
        Try

            If Me.bTextHeightUD AndAlso Not Me.CurrentSMapSurface Is Nothing Then
                If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                    For Each tgos In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        If TypeOf tgos Is GraphicObjects.SMTextGraphic Then
                            ' The new font is always Bold, whatever style the previous font had.
                            Dim sc As New System.Drawing.Font(CType(tgos, GraphicObjects.SMTextGraphic).Font.Name, Me.numUDTextHeight.Value, FontStyle.Bold)
                            CType(tgos, GraphicObjects.SMTextGraphic).Font = sc
                        End If
                    Next
                End If
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.TextHeight = Me.numUDTextHeight.Value
                Me.CurrentSMapSurface.Invalidate()
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub



    ''' <summary>
    ''' Edits the text of the selected text graphics through an input box. The prompt is pre-filled
    ''' from the last selected item when that item is text. An empty answer, which is also what
    ''' InputBox returns on Cancel, changes nothing. Otherwise every selected text graphic gets the
    ''' new text, and each one that is not an SMTextBlock is resized to the measured width of the
    ''' new string in its own font. Focus then moves to the text-color button.
    ''' </summary>
    Private Sub btnTextProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextProperties.Click
        Dim tmpText As String
        Dim imSi As Integer
        Dim sgo As GraphicObjects.SMGraphicObject
        Dim grf As System.Drawing.Graphics
        Dim dsPtI, dsPNt, dsCh As SizeF
        Try
            tmpText = ""
            If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                imSi = Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count - 1
                ' Only the last item in the selection supplies the default text.
                If TypeOf (Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Item(imSi)) Is GraphicObjects.SMTextGraphic Then
                    With Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        Me.smtext = CType(.Item(imSi), GraphicObjects.SMTextGraphic).Text
                        tmpText = Me.smtext
                    End With
                Else
                    tmpText = ""
                End If
            End If
            Me.smtext = InputBox("Please enter text", "Edit Text", tmpText)
            If Len(Me.smtext) > 0 Then
                If Not Me.CurrentSMapSurface Is Nothing Then
                    If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                        For Each sgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                            If TypeOf sgo Is GraphicObjects.SMTextGraphic Then
                                CType(sgo, GraphicObjects.SMTextGraphic).Text = Me.smtext
                                grf = Me.CurrentSMapSurface.CreateGraphics

                                Try
                                    ' ResetTransform ensures no transform scales the measured
                                    ' size.
                                    grf.ResetTransform()
                                    If (TypeOf sgo Is GraphicObjects.SMTextBlock) Then
                                        ' Text blocks receive the new text but keep their
                                        ' rectangle. Continue For still runs the Finally block, so
                                        ' this Graphics is disposed.
                                        Continue For
                                    End If
                                    dsPtI = grf.MeasureString(Me.smtext, CType(sgo, GraphicObjects.SMTextGraphic).Font)
                                    dsPNt = sgo.Rectangle.Size()
                                    ' Width comes from the measured string, while X, Y and height
                                    ' stay. For example, a 50 by 12 rectangle whose new text
                                    ' measures 84.3 wide becomes 84.3 by 12 at the same X and Y.
                                    dsCh = New SizeF(dsPtI.Width, dsPNt.Height)
                                    CType(sgo, GraphicObjects.SMTextGraphic).Rectangle = New RectangleF(CType(sgo, GraphicObjects.SMTextGraphic).X, CType(sgo, GraphicObjects.SMTextGraphic).Y, dsCh.Width, dsCh.Height)
                                Finally
                                    If Not grf Is Nothing Then grf.Dispose()
                                End Try
                            End If
                        Next
                    End If
                    Me.CurrentSMapSurface.Invalidate()
                End If
            End If
            Me.btnTextColor.Focus()
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Picks a text color. On OK the button shows it, CurrentGraphicProperties takes it, and every
    ''' selected text graphic gets it before the map repaints. Cancel leaves everything unchanged.
    ''' </summary>
    Private Sub btnTextColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextColor.Click
        Dim sgo As GraphicObjects.SMGraphicObject
        Try

            ' colDialog is shared by the text, line and fill color buttons, so it opens on
            ' whichever color was last picked in any of them.
            If Me.colDialog.ShowDialog(Me.ParentForm) <> System.Windows.Forms.DialogResult.OK Then Return
            Me.btnTextColor.BackColor = colDialog.Color

            If Not Me.CurrentSMapSurface Is Nothing Then
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.TextColor = colDialog.Color
                If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                    For Each sgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        If TypeOf sgo Is GraphicObjects.SMTextGraphic Then
                            CType(sgo, GraphicObjects.SMTextGraphic).GraphicProperties.TextColor = Me.btnTextColor.BackColor
                        End If
                    Next
                End If
                Me.CurrentSMapSurface.Invalidate()
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Applies a picked line color, skipping location and controller boundary graphics. The button
    ''' shows the color with the alpha from the line transparency slider, while
    ''' CurrentGraphicProperties and the selected objects get the dialog color as picked.
    ''' </summary>
    Private Sub btnLineColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLineColor.Click
        Dim sgo As GraphicObjects.SMGraphicObject
        Try
            If Me.colDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return

            ' For example, slider value 128 with a picked pure red gives the button an ARGB of
            ' 128, 255, 0, 0.
            Me.btnLineColor.BackColor = System.Drawing.Color.FromArgb(Me.CtlTransparencyLineColor.Value, Me.colDialog.Color)
            If Not Me.CurrentSMapSurface Is Nothing Then
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.LineColor = Me.colDialog.Color
                If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                    For Each sgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        If TypeOf sgo Is GraphicObjects.SMLocationBoundaryGraphic Or TypeOf sgo Is GraphicObjects.SMControllerBoundaryGraphic Then

                        Else
                            sgo.GraphicProperties.LineColor = Me.colDialog.Color
                        End If
                    Next
                End If
                Me.CurrentSMapSurface.Invalidate()
            End If

        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the fill button's RGB and replaces its alpha with the slider value. That color then
    ''' goes to CurrentGraphicProperties and to every selected object except controller and location
    ''' boundaries, the map repaints, and the button's tooltip shows the value. The Single is
    ''' converted to Byte by rounding, so 127.6 becomes alpha 128; a value outside 0 to 255 would
    ''' overflow, and the load handler limits the slider to that range.
    ''' </summary>
    Private Sub CtlTransparencyFillColor_ValueChanged(ByVal value As Single) Handles CtlTransparencyFillColor.ValueChanged
        Dim sgo As GraphicObjects.SMGraphicObject
        Try
            Dim tmpColor As System.Drawing.Color
            tmpColor = Me.btnFillColor.BackColor
            Dim tmpIn As Byte
            tmpIn = value
            Me.btnFillColor.BackColor = System.Drawing.Color.FromArgb(tmpIn, tmpColor.R, tmpColor.G, tmpColor.B)
            If Not Me.CurrentSMapSurface Is Nothing Then
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.FillColor = Me.btnFillColor.BackColor
                If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                    For Each sgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        If Not (TypeOf sgo Is GraphicObjects.SMControllerBoundaryGraphic) And Not (TypeOf sgo Is GraphicObjects.SMLocationBoundaryGraphic) Then
                            sgo.GraphicProperties.FillColor = Me.btnFillColor.BackColor
                        End If
                    Next
                End If
                CurrentSMapSurface.Invalidate()
            End If
            ToolTip1.SetToolTip(Me.btnFillColor, CtlTransparencyFillColor.Value.ToString)
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Does for the line color what the fill slider does for fill: the alpha comes from the slider,
    ''' the RGB is kept from btnLineColor, and the result is written to the current style and the
    ''' eligible selected objects.
    ''' </summary>
    Private Sub CtlTransparencyLineColor_ValueChanged(ByVal Value As Single) Handles CtlTransparencyLineColor.ValueChanged
        Dim sgo As GraphicObjects.SMGraphicObject
        Try
            Dim tmpColor As System.Drawing.Color
            tmpColor = Me.btnLineColor.BackColor
            Dim tmpIn As Byte
            tmpIn = Value
            Me.btnLineColor.BackColor = System.Drawing.Color.FromArgb(tmpIn, tmpColor.R, tmpColor.G, tmpColor.B)
            If Not Me.CurrentSMapSurface Is Nothing Then
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.LineColor = Me.btnLineColor.BackColor
                If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                    For Each sgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        If Not (TypeOf sgo Is GraphicObjects.SMControllerBoundaryGraphic) And Not (TypeOf sgo Is GraphicObjects.SMLocationBoundaryGraphic) Then
                            sgo.GraphicProperties.LineColor = Me.btnLineColor.BackColor
                        End If
                    Next
                End If
                Me.CurrentSMapSurface.Invalidate()
            End If

            Me.ToolTip1.SetToolTip(Me.btnLineColor, Me.CtlTransparencyLineColor.Value.ToString)
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the chosen name to a DashStyle and writes it to every selected object except controller
    ''' and location boundaries and to CurrentGraphicProperties, then repaints. It does nothing
    ''' while bDashStyleCB is False, which the selection handler uses while setting the combo from a
    ''' selected object.
    ''' </summary>
    Private Sub cboDashStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDashStyle.SelectedIndexChanged
        Dim sgo As GraphicObjects.SMGraphicObject
        Dim DSStyle As DashStyle
        Try
            If bDashStyleCB = True Then
                Dim cDS As String
                ' With no selected item, no dash style is written and only the repaint below runs.
                If Not cboDashStyle.SelectedItem Is Nothing Then
                    cDS = Me.hshDashStyles.Item(cboDashStyle.SelectedItem.ToString)
                    If cDS = "Solid" Then
                        DSStyle = DashStyle.Solid
                    ElseIf cDS = "Dash" Then
                        DSStyle = DashStyle.Dash
                    ElseIf cDS = "Dot" Then
                        DSStyle = DashStyle.Dot
                    ElseIf cDS = "DashDot" Then
                        DSStyle = DashStyle.DashDot
                    ElseIf cDS = "DashDotDot" Then
                        DSStyle = DashStyle.DashDotDot
                    ElseIf cDS = "Custom" Then
                        DSStyle = DashStyle.Custom
                    End If
                    If Not Me.CurrentSMapSurface Is Nothing Then
                        If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                            For Each sgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                                If TypeOf sgo Is GraphicObjects.SMControllerBoundaryGraphic Or TypeOf sgo Is GraphicObjects.SMLocationBoundaryGraphic Then

                                Else
                                    sgo.GraphicProperties.DashStyle = DSStyle
                                End If
                            Next
                        End If
                        Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.DashStyle = DSStyle
                    End If
                Else
                    Me.bDashStyleCB = True
                End If
                CurrentSMapSurface.Invalidate()
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the new width to each eligible selected object and to CurrentGraphicProperties, then
    ''' repaints. Unfilled path graphics also recompute their area through UpdateArea with the
    ''' surface's GraphicsTransform; filled paths are not recomputed here.
    ''' </summary>
    Private Sub numUDLineWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numUDLineWidth.ValueChanged
        Dim sgo As GraphicObjects.SMGraphicObject
        Try
            If Not Me.CurrentSMapSurface Is Nothing Then
                If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                    For Each sgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        If TypeOf sgo Is GraphicObjects.SMControllerBoundaryGraphic Or TypeOf sgo Is GraphicObjects.SMLocationBoundaryGraphic Then
                        Else
                            sgo.GraphicProperties.LineWidth = Me.numUDLineWidth.Value
                            If TypeOf sgo Is GraphicObjects.SMPathGraphic Then
                                If sgo.GraphicProperties.Fill = False Then
                                    CType(sgo, GraphicObjects.SMPathGraphic).UpdateArea(Me.CurrentSMapSurface.GraphicsTransform)
                                End If
                            End If
                        End If
                    Next
                End If
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.LineWidth = Me.numUDLineWidth.Value
                CurrentSMapSurface.Invalidate()
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Switches fill on or off for the eligible selection and for the current style. Text graphics
    ''' show and fill their frame exactly when fill is on, and path graphics recompute their area
    ''' after every change. Because the selection handler sets CheckState, selecting an object whose
    ''' fill differs from the box also runs this handler, which writes that object's own value back
    ''' onto it.
    ''' </summary>
    Private Sub chkBoxFill_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBoxFill.CheckedChanged
        Dim sgo As GraphicObjects.SMGraphicObject
        Try
            If Not Me.CurrentSMapSurface Is Nothing Then
                If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                    For Each sgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        If TypeOf sgo Is GraphicObjects.SMControllerBoundaryGraphic Or TypeOf sgo Is GraphicObjects.SMLocationBoundaryGraphic Then

                        Else
                            sgo.GraphicProperties.Fill = Me.chkBoxFill.Checked
                            If TypeOf sgo Is GraphicObjects.SMTextGraphic Then CType(sgo, GraphicObjects.SMTextGraphic).ShowFrame = sgo.GraphicProperties.Fill
                            If TypeOf sgo Is GraphicObjects.SMTextGraphic Then CType(sgo, GraphicObjects.SMTextGraphic).FillFrame = sgo.GraphicProperties.Fill
                            If TypeOf sgo Is GraphicObjects.SMPathGraphic Then CType(sgo, GraphicObjects.SMPathGraphic).UpdateArea(Me.CurrentSMapSurface.GraphicsTransform)
                        End If
                    Next
                End If
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.Fill = Me.chkBoxFill.Checked
                CurrentSMapSurface.Invalidate()
            End If

        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Asks for a name and creates or replaces a named style. A valid name used by neither the
    ''' site's named styles nor the system styles becomes a new style built from the controls and is
    ''' added to the site and to the menu. That style includes the text color and, as
    ''' transparencies, the alpha of the fill and line buttons. For a name already in use, the user
    ''' may replace the existing style; No or Cancel does nothing.
    ''' </summary>
    Private Sub AddNamedStyle(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim namedStyle As String
        Dim sns As GraphicObjects.SMGraphicStyle
        Dim newns As GraphicObjects.SMGraphicStyle
        Try
            namedStyle = InputBox("Enter the name of the Style you want to add.", "New Named Style")
            ' Invalid shows the forbidden characters and TooShort asks for at least one character;
            ' any other code has no case and does nothing.
            Select Case Tools.SMDeclarations.IsValidNamedStyleName(namedStyle)
                Case Tools.eNamedStyleValidationCode.Invalid
                    MsgBox("Named Styles cannot contain the following characters < > / \ : ; ? * | = ` [ ] { } """, MsgBoxStyle.Information)

                Case Tools.eNamedStyleValidationCode.Valid
                    ' And, not AndAlso, so both collections are always queried.
                    If Not Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles.Contains(namedStyle) And Not Database.SMDB.SystemStyles.Contains(namedStyle) Then
                        sns = New GraphicObjects.SMGraphicStyle()
                        sns.Name = namedStyle
                        ' Layer "0" when there is no combo selection. Otherwise the user layer
                        ' named in the combo, else the system layer of that name, and when that
                        ' still leaves Layer as Nothing, the database's active layer.
                        If Me.cboLayers Is Nothing OrElse Me.cboLayers.SelectedIndex = -1 Then
                            sns.Layer = Database.SMDB.SystemLayers("0")
                        Else
                            If Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Contains(Me.cboLayers.Text) Then
                                sns.Layer = Me.CurrentSMapSurface.ActiveSite.Database.UserLayers.Item(Me.cboLayers.Text)
                            Else
                                sns.Layer = Database.SMDB.SystemLayers.Item(Me.cboLayers.Text)
                            End If
                            If sns.Layer Is Nothing Then
                                If Not Me.CurrentSMapSurface.ActiveSite.Database.ActiveLayer Is Nothing Then
                                    sns.Layer = Me.CurrentSMapSurface.ActiveSite.Database.ActiveLayer
                                End If
                            End If
                        End If
                        sns.Fill = Me.chkBoxFill.Checked
                        sns.FillColor = Me.btnFillColor.BackColor
                        sns.FillTransparency = Me.btnFillColor.BackColor.A
                        sns.LineColor = Me.btnLineColor.BackColor
                        sns.LineTransparency = Me.btnLineColor.BackColor.A
                        sns.LineWidth = Me.numUDLineWidth.Value
                        sns.DashStyle = Me.GetDashStyle
                        sns.TextColor = Me.btnTextColor.BackColor
                        Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles.Add(sns)
                        ' The new style is appended to the existing menu rather than rebuilding
                        ' it; its click goes to SetGraphicPropertiesFromNamedStyles like the
                        ' rebuilt entries.
                        Me.namedStylesMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(sns.Name, New System.EventHandler(AddressOf Me.SetGraphicPropertiesFromNamedStyles)))
                        Me.btnNamedStyles.ContextMenu = Me.namedStylesMenu
                    Else
                        Dim ch As MsgBoxResult
                        ch = MsgBox("This Named Style already exists please enter another name.  Would you like to replace the existing style?", MsgBoxStyle.YesNoCancel)
                        If ch = MsgBoxResult.Yes Then
                            ' The replacement comes from GetGraphicProperties, so unlike a new
                            ' style it does not set TextColor, FillTransparency or
                            ' LineTransparency from the controls.
                            newns = Me.GetGraphicProperties
                            newns.Name = namedStyle
                            Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles.Item(namedStyle) = newns
                        End If
                    End If
                Case Tools.eNamedStyleValidationCode.TooShort
                    MsgBox("Names must be at least one character in length.", MsgBoxStyle.Information)
            End Select
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the shared named-styles dialog, centred on screen and modal to the parent form, but
    ''' only when the site already has at least one named style. Edits come back through the
    ''' dialog's ModifiedNamedStyles event.
    ''' </summary>
    Private Sub btnEditNameStyles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles.Count > 0 Then
                Me.m_frmNamedStyles.InitForm(Me.CurrentSMapSurface.ActiveSite.Database, Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles)
                Me.m_frmNamedStyles.ClientDB = Me.ClientDB
                Me.m_frmNamedStyles.StartPosition = FormStartPosition.CenterScreen
                Me.m_frmNamedStyles.ShowDialog(Me.ParentForm)
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the tooltips and label texts from translation keys through TranslateMapItem. It runs
    ''' each time a non-null ClientDB is assigned, and each run creates a new ToolTip that is added
    ''' to the designer's components container.
    ''' </summary>
    Private Sub InitToolbar()
        Try

            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.ToolTip1.SetToolTip(Me.btnFillColor, Me.TranslateMapItem("GRPR_FILLCOL_94"))
            Me.ToolTip1.SetToolTip(Me.btnTextProperties, Me.TranslateMapItem("GRPR_TEXT_96"))
            Me.ToolTip1.SetToolTip(Me.btnTextColor, Me.TranslateMapItem("GRPR_TEXTCOL_97"))
            Me.ToolTip1.SetToolTip(Me.btnNamedStyles, Me.TranslateMapItem("GRPR_NMESTYLES_91"))
            Me.ToolTip1.SetToolTip(Me.btnPropertyPainter, Me.TranslateMapItem("GRPR_PROPPAINT_90"))
            Me.ToolTip1.SetToolTip(Me.cboDashStyle, Me.TranslateMapItem("GRPR_LINETYPE_98"))
            Me.ToolTip1.SetToolTip(Me.btnMakeStyleUnique, Me.TranslateMapItem("GRPR_NMESTUNQU_92"))

            Me.ToolTip1.SetToolTip(Me.btnPoint, Me.TranslateMapItem("TBARS_PNTMODE_45"))
            Me.ToolTip1.SetToolTip(Me.btnSegment, Me.TranslateMapItem("TBARS_SEGMODE_46"))
            Me.ToolTip1.SetToolTip(Me.btnAddPoint, Me.TranslateMapItem("TBARS_ADDPTMODE_47"))
            Me.ToolTip1.SetToolTip(Me.btnConverToPath, Me.TranslateMapItem("TBARS_CVTPOLY_49"))
            Me.ToolTip1.SetToolTip(Me.btnEditMapObject, Me.TranslateMapItem("TBARS_EDIT_200"))


            Me.lblLine.Text = Me.TranslateMapItem("GRPR_LINE_95")
            Me.lblGraphicObject.Text = Me.TranslateMapItem("SMAP_ENTITY_170")
            Me.chkBoxFill.Text = Me.TranslateMapItem("GRPR_FILL_93")
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Disables the whole control, and with it every button on it, while the published edit mode is
    ''' ReadOnly; any other mode enables it.
    ''' </summary>
    Private Sub HandlePublishMapEditMode(ByVal mode_type As Tools.eMapHostApplicationMode) Handles m_MapEditModeMGR.PublishMapEditMode
        Try
            If mode_type = Tools.eMapHostApplicationMode.ReadOnly Then
                Me.Enabled = False
            Else
                Me.Enabled = True
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the named-styles menu from scratch: Add Named Style, a separator, Edit Named
    ''' Styles, a separator, then one entry for each site named style with a non-empty name, each
    ''' routed to SetGraphicPropertiesFromNamedStyles. A caption of "-" is drawn by WinForms as a
    ''' separator. Without a surface the menu is left as it was.
    ''' </summary>
    Public Sub AddNamedStylesMenuItems()
        Try
            If Not CurrentSMapSurface Is Nothing Then

                Dim ns As GraphicObjects.SMGraphicStyle
                Me.namedStylesMenu.MenuItems.Clear()
                Me.namedStylesMenu.MenuItems.Add(New System.Windows.Forms.MenuItem("Add Named Style", New System.EventHandler(AddressOf Me.AddNamedStyle)))
                Me.namedStylesMenu.MenuItems.Add(New System.Windows.Forms.MenuItem("-"))
                Me.namedStylesMenu.MenuItems.Add(New System.Windows.Forms.MenuItem("Edit Named Styles", New System.EventHandler(AddressOf Me.btnEditNameStyles_Click)))
                Me.namedStylesMenu.MenuItems.Add(New System.Windows.Forms.MenuItem("-"))
                If Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles.Count > 0 Then
                    For Each ns In Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles.Values
                        If Len(ns.Name) > 0 Then
                            Me.namedStylesMenu.MenuItems.Add(New System.Windows.Forms.MenuItem(ns.Name, New System.EventHandler(AddressOf Me.SetGraphicPropertiesFromNamedStyles)))
                        End If
                    Next
                End If
                Me.btnNamedStyles.ContextMenu = Me.namedStylesMenu
            End If

        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the current style with a clone and gives that same clone to every selected object,
    ''' detaching them from whatever instance, such as a named style, they held before. The selected
    ''' objects then share one new instance with each other, so the in-place edits made by this
    ''' control's handlers change all of them together. There is no surface check here;
    ''' btnMakeStyleUnique_Click reports any failure.
    ''' </summary>
    Private Sub MakeActiveStyleUnique()
        Dim tmpGS As GraphicObjects.SMGraphicStyle = CType(CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.Clone, GraphicObjects.SMGraphicStyle)
        If Not tmpGS Is Nothing Then
            Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties = tmpGS
            Dim ms As GraphicObjects.SMGraphicObject
            If CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                For Each ms In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet

                    ' For example, three objects holding named style X all point at X beforehand;
                    ' afterwards they point at one clone, and changing their line color no longer
                    ' alters X.
                    ms.GraphicProperties = tmpGS

                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the named style whose name is the clicked menu item's text, searching the site's
    ''' named styles first and then the system styles. The controls are loaded from it, it becomes
    ''' CurrentGraphicProperties, and it is assigned to the selected objects as the same instance
    ''' rather than a clone. Later in-place edits through this control therefore change the named
    ''' style itself.
    ''' </summary>
    Private Sub SetGraphicPropertiesFromNamedStyles(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cmi As System.Windows.Forms.MenuItem
        Dim hns As GraphicObjects.SMGraphicStyle
        Dim smgo As GraphicObjects.SMGraphicObject
        Try
            cmi = CType(sender, System.Windows.Forms.MenuItem)
            If Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles.Contains(cmi.Text) Then
                hns = Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles(cmi.Text)
            Else
                hns = Database.SMDB.SystemStyles(cmi.Text)

            End If
            If Not hns Is Nothing Then
                ' Loading the controls runs the change handler of each control whose value
                ' changes, writing that value to the selection and to the previous
                ' CurrentGraphicProperties before the style itself is assigned below.
                Me.SetPropertyToolControlsFromGraphicProperties(hns)
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties = hns
                If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                    For Each smgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        ' Objects that are not block references always take the style. Block
                        ' references take it by kind: pipe graphics only when the style's layer is
                        ' an SMPipeLayer, management-group and sub-group boundaries only when it
                        ' is an SMMGRPLayer, controller and location boundaries never, and any
                        ' other block reference always.
                        If Not (TypeOf smgo Is GraphicObjects.SMBlockReference) Then
                            smgo.GraphicProperties = hns
                        Else
                            'set graphic style
                            If TypeOf smgo Is GraphicObjects.SMPipeGraphic Then
                                If Not hns.Layer Is Nothing Then
                                    If TypeOf hns.Layer Is GraphicObjects.SMPipeLayer Then
                                        smgo.GraphicProperties = hns
                                    End If
                                End If
                            ElseIf TypeOf smgo Is GraphicObjects.SMManagementGroupGraphic Or TypeOf smgo Is GraphicObjects.SMSubGroupBoundaryGraphic Then
                                If Not hns.Layer Is Nothing Then
                                    If TypeOf hns.Layer Is GraphicObjects.SMMGRPLayer Then
                                        smgo.GraphicProperties = hns
                                    End If
                                End If
                            ElseIf TypeOf smgo Is GraphicObjects.SMControllerBoundaryGraphic Then
                                'do nothing
                            ElseIf TypeOf smgo Is GraphicObjects.SMLocationBoundaryGraphic Then
                                'do nothing
                            Else
                                smgo.GraphicProperties = hns
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Applies a picked fill color. The button shows it with the fill slider's alpha, while
    ''' CurrentGraphicProperties and the selected objects other than location and controller
    ''' boundaries get the dialog color as picked, and selected text graphics are set to show their
    ''' frame.
    ''' </summary>
    Private Sub btnFillColor_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFillColor.Click
        Dim sgo As GraphicObjects.SMGraphicObject
        Try


            If Me.colDialog.ShowDialog(Me.ParentForm) <> System.Windows.Forms.DialogResult.OK Then Return
            Me.btnFillColor.BackColor = System.Drawing.Color.FromArgb(Me.CtlTransparencyFillColor.Value, Me.colDialog.Color)

            If Not Me.CurrentSMapSurface Is Nothing Then
                Me.CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties.FillColor = Me.colDialog.Color
                If CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                    For Each sgo In CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet()
                        If Not (TypeOf sgo Is GraphicObjects.SMLocationBoundaryGraphic) And Not (TypeOf sgo Is GraphicObjects.SMControllerBoundaryGraphic) Then
                            If TypeOf sgo Is GraphicObjects.SMTextGraphic Then CType(sgo, GraphicObjects.SMTextGraphic).ShowFrame = True
                            sgo.GraphicProperties.FillColor = Me.colDialog.Color
                        End If
                    Next
                End If
                Me.CurrentSMapSurface.Invalidate()
            End If

        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Loads every style control from the given style; each assignment that changes a control's
    ''' value raises that control's change handler. A LineWidth outside 0 to 1000 makes the
    ''' numUDLineWidth assignment throw, and the exception handler then reports it with the later
    ''' controls still unset.
    ''' </summary>
    Private Sub SetPropertyToolControlsFromGraphicProperties(ByVal ChangeGSP As GraphicObjects.SMGraphicStyle)
        Try
            Me.chkBoxFill.Checked = ChangeGSP.Fill
            Me.btnFillColor.BackColor = ChangeGSP.FillColor
            Me.btnLineColor.BackColor = ChangeGSP.LineColor
            Me.btnTextColor.BackColor = ChangeGSP.TextColor
            Me.numUDTextHeight.Value = ChangeGSP.TextHeight
            Me.numUDLineWidth.Value = ChangeGSP.LineWidth

            ' A dash style not listed here leaves the combo text unchanged.
            Select Case ChangeGSP.DashStyle
                Case DashStyle.Solid
                    Me.cboDashStyle.Text = "Solid"
                Case DashStyle.Dash
                    Me.cboDashStyle.Text = "Dash"
                Case DashStyle.DashDot
                    Me.cboDashStyle.Text = "DashDot"
                Case DashStyle.DashDotDot
                    Me.cboDashStyle.Text = "DashDotDot"
                Case DashStyle.Dot
                    Me.cboDashStyle.Text = "Dot"
                Case DashStyle.Custom
                    Me.cboDashStyle.Text = "Custom"
            End Select

            If Not ChangeGSP.Layer Is Nothing Then
                Me.bPropertyComboLayer = False
                Me.cboLayers.Text = ChangeGSP.Layer.Name
                Me.bPropertyComboLayer = True
            Else
                ' A style with no layer is given the system zero layer in place, so the style
                ' passed in is itself changed.
                ChangeGSP.Layer = Database.SMDB.SystemLayers.Item(Tools.SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                Me.bPropertyComboLayer = False
                Me.cboLayers.Text = ChangeGSP.Layer.Name
                Me.bPropertyComboLayer = True
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub


#Region " multiple SMap object support"
    ''' <summary>
    ''' Surface whose active site's database supplies the selection set, CurrentGraphicProperties,
    ''' named styles and layers used by every handler here.
    ''' </summary>
    Public Property CurrentSMapSurface() As SMapControls.MapSurface
        Get
            Return Me.m_SMapSurface
        End Get
        Set(ByVal Value As SMapControls.MapSurface)
            Me.m_SMapSurface = Value
        End Set
    End Property
    ''' <summary>
    ''' Bind Property Toolbar interface to current SMapSurface SelectionChanged event.
    ''' </summary>
    ''' <param name="sender">Object that published SelectionChanged event.</param>
    ''' <param name="e">empty arguments</param>
    ''' <remarks></remarks>
    Private Sub m_SMapSurface_SelectionChanged(ByVal sender As Object, ByVal e As SurveyorGraphics.SMapControls.SelectionChangedEventArgs) Handles m_SMapSurface.SelectionChanged
        ' Nothing can be read or written without a surface and an active site, so the event is
        ' ignored until both exist.
        If Me.CurrentSMapSurface Is Nothing Then Exit Sub
        If Me.CurrentSMapSurface.ActiveSite Is Nothing Then Exit Sub
        Try
            Dim sgo As GraphicObjects.SMGraphicObject
            Dim tmpGS As GraphicObjects.SMGraphicStyle
            If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count > 0 Then
                ' A pending paste from the property painter comes first. Each selected object
                ' other than controller boundaries, location boundaries and pipe graphics gets its
                ' own clone of the copied style, the painter disarms, and the map repaints without
                ' any control being loaded.
                If Me.bStylePropertyCopy Then
                    For Each sgo In Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet
                        If Not (TypeOf sgo Is GraphicObjects.SMControllerBoundaryGraphic) And Not (TypeOf sgo Is GraphicObjects.SMLocationBoundaryGraphic) And Not (TypeOf sgo Is GraphicObjects.SMPipeGraphic) Then sgo.GraphicProperties = CType(Me.ChangeGraphicStyleProperties.Clone, GraphicObjects.SMGraphicStyle)
                    Next
                    Me.bStylePropertyCopy = False
                    Me.CurrentSMapSurface.Invalidate()
                    Return
                End If
                ' With exactly one object selected, the controls are loaded from its style; with
                ' more than one, the controls keep their values.
                If Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Count = 1 Then
                    If Me.bStylePropertyCopy Then
                        If Not (TypeOf Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Item(0) Is GraphicObjects.SMBoundaryGraphic) And Not (TypeOf Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Item(0) Is GraphicObjects.SMPipeGraphic) Then Me.CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Item(0).GraphicProperties = CType(Me.ChangeGraphicStyleProperties.Clone, GraphicObjects.SMGraphicStyle)
                        Me.bStylePropertyCopy = False
                    End If
                    sgo = CurrentSMapSurface.ActiveSite.Database.CurrentSelectionSet.Item(0)
                    If TypeOf sgo Is GraphicObjects.SMTextGraphic Then
                        Me.btnTextProperties.Enabled = True
                        Me.btnTextColor.BackColor = sgo.GraphicProperties.TextColor
                        ' The text's size is its font size; the text height control edits that.
                        Me.bTextHeightUD = False
                        Try
                            ' If the font size lies outside the control's range the assignment
                            ' throws, and Finally still restores bTextHeightUD before the
                            ' exception leaves.
                            Me.numUDTextHeight.Value = CType(sgo, GraphicObjects.SMTextGraphic).Font.Size
                        Finally
                            Me.bTextHeightUD = True
                        End Try
                        Me.numUDTextHeight.Invalidate()
                    Else
                        Me.btnTextColor.BackColor = sgo.GraphicProperties.TextColor
                        Me.btnTextProperties.Enabled = False
                    End If
                    If sgo.GraphicProperties.Fill Then
                        Me.chkBoxFill.CheckState = CheckState.Checked
                    Else
                        Me.chkBoxFill.CheckState = CheckState.Unchecked
                    End If
                    ' The object's layer is shown in the combo, and when the combo then shows a
                    ' non-empty text, that layer is made the database's active layer by name.
                    If Not sgo.GraphicProperties.Layer Is Nothing Then
                        Me.bPropertyComboLayer = False
                        Dim bLayerChange As Boolean = False
                        If Not Me.cboLayers Is Nothing Then
                            Me.cboLayers.Text = sgo.GraphicProperties.Layer.Name
                            Me.bPropertyComboLayer = True
                            If Len(Me.cboLayers.Text) > 0 Then
                                Me.CurrentSMapSurface.ActiveSite.Database.SetActiveLayer(sgo.GraphicProperties.Layer.Name)
                                bLayerChange = True
                                If Me.CurrentSMapSurface.ActiveSite.Database.ActiveLayer.LayerOn = True Then
                                End If
                            End If
                        End If
                    End If

                    ' Setting the transparency sliders raises their ValueChanged handlers, which
                    ' rebuild the button colors from the slider alpha and write them to the
                    ' selection and the current style.
                    Me.btnFillColor.BackColor = sgo.GraphicProperties.FillColor
                    Me.CtlTransparencyFillColor.Value = sgo.GraphicProperties.FillColor.A
                    Me.btnLineColor.BackColor = sgo.GraphicProperties.LineColor
                    Me.CtlTransparencyLineColor.Value = sgo.GraphicProperties.LineColor.A
                    Me.numUDLineWidth.Text = sgo.GraphicProperties.LineWidth.ToString
                    Me.bDashStyleCB = False
                    Select Case sgo.GraphicProperties.DashStyle
                        Case DashStyle.Solid
                            Me.cboDashStyle.Text = "Solid"
                        Case DashStyle.Dash
                            Me.cboDashStyle.Text = "Dash"
                        Case DashStyle.DashDot
                            Me.cboDashStyle.Text = "DashDot"
                        Case DashStyle.DashDotDot
                            Me.cboDashStyle.Text = "DashDotDot"
                        Case DashStyle.Dot
                            Me.cboDashStyle.Text = "Dot"
                        Case DashStyle.Custom
                            Me.cboDashStyle.Text = "Custom"
                    End Select
                    Me.bDashStyleCB = True
                End If
                ' Whatever is selected, CurrentGraphicProperties ends up as a fresh style built
                ' from the controls, so it does not share any selected object's style instance.
                tmpGS = Me.GetGraphicProperties()
                CurrentSMapSurface.ActiveSite.Database.CurrentGraphicProperties = tmpGS
            End If
        Catch
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Limits both transparency sliders to 0 through 255, the range of the alpha byte their
    ''' handlers convert to. It then builds the named-styles menu, which is only filled if a surface
    ''' is already set.
    ''' </summary>
    Private Sub ctlPropertiesTool_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.CtlTransparencyFillColor.Maximum = 255
            Me.CtlTransparencyFillColor.Minimum = 0
            Me.CtlTransparencyLineColor.Maximum = 255
            Me.CtlTransparencyLineColor.Minimum = 0

            Me.AddNamedStylesMenuItems()

        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub

#Region " List Boxes and Combo Boxes Sub Routines"


    ''' <summary>
    ''' Rebuilds the named-styles menu whenever the surface raises ModifiedViews; this overload only
    ''' adapts the event signature.
    ''' </summary>
    Private Sub AddNamedStylesMenuItems(ByVal sender As Object, ByVal e As SurveyorGraphics.Database.SMViews) Handles m_SMapSurface.ModifiedViews
        Try
            Me.AddNamedStylesMenuItems()
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the collection the dialog returns as the site's named styles, rebuilds the menu from
    ''' it, and raises ModifiedNamedStyles again for this control's own listeners.
    ''' </summary>
    Private Sub m_frmNamedStyles_ModifiedNamedStyles(ByVal named_styles As GraphicObjects.SMNamedStyles) Handles m_frmNamedStyles.ModifiedNamedStyles
        Try
            Me.CurrentSMapSurface.ActiveSite.Database.NamedStyles = named_styles
            Me.AddNamedStylesMenuItems()
            RaiseEvent ModifiedNamedStyles()
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Gives the current style and the selection one fresh shared clone, then repaints.
    ''' </summary>
    Private Sub btnMakeStyleUnique_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakeStyleUnique.Click
        Try
            Me.MakeActiveStyleUnique()
            Me.CurrentSMapSurface.Invalidate()

        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " IMapTranslation "
    ''' <summary>
    ''' Source of translations. Assigning a non-null value translates the tooltips and labels at
    ''' once through InitToolbar, and the same value is passed to the named-styles dialog before it
    ''' opens.
    ''' </summary>
    Public Property ClientDB() As Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase
        Get
            Return Me.bSMDB
        End Get
        Set(ByVal Value As Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase)
            Me.bSMDB = Value
            If Not Value Is Nothing Then
                InitToolbar()
            End If
        End Set

    End Property
    Private bSMDB As Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase
    ''' <summary>
    ''' Looks up a key through ClientDB. With no ClientDB the key itself is returned, so tooltips
    ''' show the raw key; if the lookup throws, the result is an empty string.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements Tools.IMapTranslation.TranslateMapItem
        Try
            If Not (Me.ClientDB Is Nothing) Then
                Return Me.ClientDB.TranslateMapItem(key)
            Else
                Return key
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

#End Region


#Region " perform app switching "
    ''' <summary>
    ''' Shows the current vertex mode on the three buttons: the button for the active mode turns
    ''' light yellow and pressed, the others use the Control system color and are released. None
    ''' releases all three.
    ''' </summary>
    Private Sub SetButtonColors()
        Try
            Select Case Me.m_MapEditModeMGR.CurrentVertexMode
                Case Tools.eVertexMode.None
                    Me.btnAddPoint.BackColor = SystemColors.Control
                    Me.btnPoint.BackColor = System.Drawing.SystemColors.Control
                    Me.btnSegment.BackColor = System.Drawing.SystemColors.Control
                    Me.btnAddPoint.IsPressed = False
                    Me.btnPoint.IsPressed = False
                    Me.btnSegment.IsPressed = False
                Case Tools.eVertexMode.VertexMode
                    Me.btnAddPoint.BackColor = System.Drawing.SystemColors.Control
                    Me.btnPoint.BackColor = Color.LightYellow
                    Me.btnSegment.BackColor = System.Drawing.SystemColors.Control
                    Me.btnAddPoint.IsPressed = False
                    Me.btnPoint.IsPressed = True
                    Me.btnSegment.IsPressed = False
                Case Tools.eVertexMode.SegmentMode
                    Me.btnAddPoint.BackColor = System.Drawing.SystemColors.Control
                    Me.btnPoint.BackColor = System.Drawing.SystemColors.Control
                    Me.btnSegment.BackColor = Color.LightYellow
                    Me.btnAddPoint.IsPressed = False
                    Me.btnPoint.IsPressed = False
                    Me.btnSegment.IsPressed = True
                Case Tools.eVertexMode.AddPoint
                    Me.btnAddPoint.BackColor = Color.LightYellow
                    Me.btnPoint.BackColor = System.Drawing.SystemColors.Control
                    Me.btnSegment.BackColor = System.Drawing.SystemColors.Control
                    Me.btnAddPoint.IsPressed = True
                    Me.btnPoint.IsPressed = False
                    Me.btnSegment.IsPressed = False
            End Select
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Sets the label's tooltip again on every hover, translated through TranslateMapItem.
    ''' </summary>
    Private Sub lblGraphicObject_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGraphicObject.MouseHover
        Try

            Me.ToolTip1.SetToolTip(Me.lblGraphicObject, Me.TranslateMapItem("SMAP_ENTITY_170"))
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the vertex-mode buttons whenever m_MapEditModeMGR publishes a vertex-mode change,
    ''' whatever its source; exceptions here are ignored.
    ''' </summary>
    Private Sub HandleVertexModeChanged(ByVal source As Object, ByVal mode_type As Tools.eVertexMode) Handles m_MapEditModeMGR.PublishVertexModeChanged
        Try
            Me.SetButtonColors()

        Catch ex As Exception

        End Try

    End Sub

#Region " IConfigureToolbar "
    ''' <summary>
    ''' Declared to implement IConfigureToolbars.ConfigureToolbars.
    ''' </summary>
    Public Event ConfigureToolbars As Tools.IConfigureToolbars.ConfigureToolbarsEventHandler Implements Tools.IConfigureToolbars.ConfigureToolbars
#End Region

    ''' <summary>
    ''' Shared click handler of the vertex and segment buttons, dispatched on the button's Command
    ''' string. Each button toggles its own mode: clicking it while its mode is active returns to
    ''' None, and from any other mode it switches to its own. For example, clicking the segment
    ''' button in AddPoint mode gives SegmentMode, and clicking it again gives None. Unlike the
    ''' add-vertex handler, this one does not recolor the buttons itself; HandleVertexModeChanged
    ''' does that when m_MapEditModeMGR raises PublishVertexModeChanged.
    ''' </summary>
    Private Sub HandleVertexModeButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ic As SurveyorGraphics.Controls.ctlCommandButton
        Dim str As String
        Try
            If TypeOf (sender) Is SurveyorGraphics.Controls.ctlCommandButton Then
                ic = CType(sender, SurveyorGraphics.Controls.ctlCommandButton)
                ' A command that is Nothing or not a String is ignored.
                If Not ic.Command Is Nothing AndAlso TypeOf (ic.Command) Is String Then
                    str = ic.Command
                    Select Case str
                        Case "Poly Vertex Mode"
                            Select Case Me.m_MapEditModeMGR.CurrentVertexMode
                                Case Tools.eVertexMode.AddPoint
                                    Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.VertexMode
                                Case Tools.eVertexMode.None
                                    Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.VertexMode
                                Case Tools.eVertexMode.SegmentMode
                                    Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.VertexMode
                                Case Tools.eVertexMode.VertexMode
                                    Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.None
                            End Select
                            Me.m_MapEditModeMGR.PublishGlobalVertexModeChange(Me, m_MapEditModeMGR.CurrentVertexMode)
                        Case "Poly Segment Mode"
                            Select Case Me.m_MapEditModeMGR.CurrentVertexMode
                                Case Tools.eVertexMode.AddPoint
                                    Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.SegmentMode
                                Case Tools.eVertexMode.None
                                    Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.SegmentMode
                                Case Tools.eVertexMode.SegmentMode
                                    Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.None
                                Case Tools.eVertexMode.VertexMode
                                    Me.m_MapEditModeMGR.CurrentVertexMode = Tools.eVertexMode.SegmentMode
                            End Select
                            Me.m_MapEditModeMGR.PublishGlobalVertexModeChange(Me, m_MapEditModeMGR.CurrentVertexMode)
                    End Select
                End If
            End If
        Catch ex As Exception
            Me.m_ExHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
