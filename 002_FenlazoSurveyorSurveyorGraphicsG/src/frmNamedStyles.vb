' Option Compare Text makes every string comparison in this file case-insensitive, including the
' Select Case in _reserved, the name check in _isNewName and the "Reserved" tag tests. The form
' edits a copy of a named-style collection. InitForm copies the styles into the list view and a
' private working collection. Selecting one list entry binds _oNamedStyle and fills the editing
' controls, and each control handler writes its value back into that entry. Delete and rename
' change both the list and the working collection. On exit the user can save, which raises
' ModifiedNamedStyles with a clone of the working collection.
Option Compare Text

Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports Fenlazo.Surveyor.SurveyorGraphics.Controls

#Region "Named Styles"

Partial Public Class frmNamedStyles
    Implements Tools.IMapTranslation

    ''' <summary>
    ''' Set by every edit, delete, rename and layer change. Checked only in btnExit_Click to decide
    ''' whether to ask about saving.
    ''' </summary>
    Private _blnChanged As Boolean
    ''' <summary>
    ''' The style being edited. It is Nothing until exactly one list item is selected, and it is
    ''' cleared when that style is deleted. Every change handler does nothing while it is Nothing.
    ''' </summary>
    Private _oNamedStyle As GraphicObjects.SMGraphicStyle
    ''' <summary>
    ''' Working copy of the styles. InitForm replaces it with a clone of the caller's collection, so
    ''' edits reach the caller only through the ModifiedNamedStyles event.
    ''' </summary>
    Private _oNamedStyles As GraphicObjects.SMNamedStyles = New GraphicObjects.SMNamedStyles
    ''' <summary>
    ''' Maps each dash-style display name to itself. StringDictionary keys are case-insensitive, so
    ''' a lookup such as "dashdot" still finds "DashDot".
    ''' </summary>
    Private _types As Collections.Specialized.StringDictionary = New Collections.Specialized.StringDictionary
    Private _oDB As SMDB
    ''' <summary>
    ''' Every handler in the form sends its caught exceptions here instead of letting them escape
    ''' the event.
    ''' </summary>
    Private _oExHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmNamedStyles")

    ''' <summary>
    ''' Raised only from btnExit_Click when the user answers Yes. The argument is a clone of the
    ''' working collection.
    ''' </summary>
    Public Event ModifiedNamedStyles(ByVal styles As GraphicObjects.SMNamedStyles)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        ' prepare my dictionary
        _types.Add("Solid", "Solid")
        ' These six keys match the six Select Case branches in cboDashStyle_SelectedIndexChanged,
        ' so the two lists must change together.
        _types.Add("Dash", "Dash")
        _types.Add("Dot", "Dot")
        _types.Add("DashDot", "DashDot")
        _types.Add("DashDotDot", "DashDotDot")
        _types.Add("Custom", "Custom")
        ' Line width is limited to 0 through 1000 with two decimals, so values such as 0.25 can be
        ' entered.
        Try
            numUDLineWidth.Minimum = 0
            numUDLineWidth.Maximum = 1000
            numUDLineWidth.DecimalPlaces = 2
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try

    End Sub

#Region "Initialization"

    ''' <summary>
    ''' Must be called before the form is used. It stores DB for the layer lookups, fills the list
    ''' view from oStyles and marks reserved names, clones the styles into the working collection,
    ''' and lists layer "0" followed by each user layer in the layer combo.
    ''' </summary>
    Public Sub InitForm(ByVal DB As SMDB, ByVal oStyles As GraphicObjects.SMNamedStyles)
        Try
            Dim lvItem As ListViewItem
            Dim oLayerX As GraphicObjects.SMLayer
            Dim oStyleX As GraphicObjects.SMGraphicStyle

            Me.Database = DB
            ' ListView.Clear also removes columns, so the form depends on the default view needing
            ' none.
            lvNamedStyles.Clear()

            ' When oStyles is empty the working collection is not replaced and keeps whatever it
            ' held before, which starts out as a new empty collection.
            If oStyles.Count > 0 Then
                For Each oStyleX In oStyles.Values
                    lvItem = lvNamedStyles.Items.Add(oStyleX.Name)
                    ' The Tag marks reserved items, and delete and rename test it later. Reserved
                    ' names are greyed out but can still be selected and edited.
                    If _reserved(oStyleX.Name) Then
                        lvItem.Tag = "Reserved"
                        lvItem.ForeColor = System.Drawing.Color.DarkGray
                    Else
                        lvItem.Tag = "User"
                    End If
                Next
                _oNamedStyles = oStyles.Clone
            End If

            CtlLayerCombo1.Items.Clear()
            ' "0" is always the first entry, so a layer can be chosen even when the database has
            ' no user layers.
            CtlLayerCombo1.Items.Add("0")
            If DB.UserLayers.Count > 0 Then
                For Each oLayerX In DB.UserLayers.Values
                    CtlLayerCombo1.Items.Add(oLayerX.ToString)
                Next
            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Property ExHandler() As UnexpectedExceptionHandler
        Get
            Return _oExHandler
        End Get
        Set(ByVal Value As UnexpectedExceptionHandler)
            _oExHandler = Value
        End Set
    End Property

    Public Property Database() As Database.SMDB
        Get
            Return _oDB
        End Get
        Set(ByVal Value As Database.SMDB)
            _oDB = Value
        End Set
    End Property

    ''' <summary>
    ''' True for the four bracketed system style names. Option Compare Text makes the match
    ''' case-insensitive, so "[default style]" also counts as reserved.
    ''' </summary>
    Private Function _reserved(ByVal highlight As String) As Boolean
        Select Case highlight
            Case "[Default Style]"
                Return True
            Case "[SubGroup Boundary]"
                Return True
            Case "[Controller Boundary]"
                Return True
            Case "[Location Boundary]"
                Return True
        End Select
        Return False
    End Function

#End Region

#Region "Exit"

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            ' _blnChanged is set by edits, deletes and renames. No closes the form without
            ' raising the event; Cancel leaves the form open.
            If _blnChanged Then
                ' Yes saves and closes, No discards and closes, and Cancel or closing the box
                ' matches neither branch, so the form stays open.
                Dim oAnswer As MsgBoxResult = MsgBox("Do you want to save changes?", MsgBoxStyle.YesNoCancel, "Edit Named Styles")
                If oAnswer = MsgBoxResult.Yes Then
                    ' Subscribers receive a fresh clone of the working collection rather than the
                    ' collection itself.
                    _oNamedStyles = _oNamedStyles.Clone
                    RaiseEvent ModifiedNamedStyles(_oNamedStyles)
                    Me.Close()
                ElseIf oAnswer = MsgBoxResult.No Then
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Delete"

    ''' <summary>
    ''' Deletes every selected user style from both the list and the working collection. Reserved
    ''' items are skipped, and one message is shown after the loop if any were selected.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim oItem As ListViewItem
        Dim blnReservedSelected As Boolean = False

        Try
            If lvNamedStyles.SelectedItems.Count > 0 Then
                For Each oItem In lvNamedStyles.SelectedItems
                    If oItem.Tag.ToString <> "Reserved" Then
                        ' If the style being edited is deleted, it is cleared first. Otherwise a
                        ' later control event would find its name missing and add it back through
                        ' the handlers' Add branch.
                        If Not _oNamedStyle Is Nothing AndAlso _oNamedStyle.Name = Trim(oItem.Text) Then _oNamedStyle = Nothing
                        _oNamedStyles.Remove(oItem.Text)
                        oItem.Remove()
                        _blnChanged = True
                    Else
                        blnReservedSelected = True
                    End If
                Next
            End If

            If blnReservedSelected Then
                MsgBox("You cannot delete system styles.", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Rename"

    ''' <summary>
    ''' Checks the proposed name against the list view texts, not the collection. Because comparison
    ''' is case-insensitive, "roads" counts as taken when "Roads" is listed. Any exception returns
    ''' False, so the rename is refused.
    ''' </summary>
    Private Function _isNewName(ByVal newName As String) As Boolean
        Dim oTest As ListViewItem
        Dim blnOk As Boolean = True

        Try
            For Each oTest In lvNamedStyles.Items
                If oTest.Text = newName Then
                    blnOk = False
                    Exit For
                End If
            Next
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
            blnOk = False
        End Try

        Return blnOk
    End Function

    ''' <summary>
    ''' Renames the single selected user style. The name must pass IsValidNamedStyleName and must
    ''' not match any listed name before the list text and the collection entry are changed.
    ''' </summary>
    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim sOldName As String
        Dim sNewName As String
        Dim oNewStyle As GraphicObjects.SMGraphicStyle

        Try
            ' Selecting several items is rejected before the zero and one cases are handled below.
            If lvNamedStyles.SelectedItems.Count > 1 Then
                MsgBox("You can only rename one View at a time!", MsgBoxStyle.Information)
                Exit Sub
            End If

            If lvNamedStyles.SelectedItems.Count = 1 Then
                If lvNamedStyles.SelectedItems.Item(0).Tag.ToString <> "Reserved" Then
                    sOldName = lvNamedStyles.SelectedItems.Item(0).Text
                    ' InputBox returns an empty string when cancelled, and that value goes through
                    ' the same validation as typed input.
                    sNewName = InputBox("Enter new name for Style", "Rename Style")

                    Select Case IsValidNamedStyleName(sNewName)
                        Case eNamedStyleValidationCode.IsValid
                            If _isNewName(sNewName) Then
                                _blnChanged = True
                                ' The entry is removed under its old key and added again after its
                                ' Name is changed, so the collection holds it under the new name.
                                ' If the old name is not found, only the list text changes.
                                If Not _oNamedStyles.Contains(sNewName) Then
                                    oNewStyle = _oNamedStyles.Item(sOldName)
                                    If Not oNewStyle Is Nothing Then
                                        oNewStyle.Name = sNewName
                                        _oNamedStyles.Remove(sOldName)
                                        _oNamedStyles.Add(oNewStyle)
                                    End If
                                End If
                                lvNamedStyles.SelectedItems.Item(0).Text = sNewName
                            Else
                                MsgBox("Name already exists!", MsgBoxStyle.Exclamation)
                            End If
                        Case eNamedStyleValidationCode.NameHasInvalidChars
                            MsgBox("Names cannot contain the following characters < > / \ : ; ? * | = ` [ ] { } """, MsgBoxStyle.OkOnly)
                        Case eNamedStyleValidationCode.NameTooShort
                            MsgBox("Names must be at least one character in length.", MsgBoxStyle.Information)
                    End Select
                Else
                    MsgBox("You cannot rename system styles.", MsgBoxStyle.Information)
                End If
            Else
                MsgBox("Please select a Style to rename.", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "LVX Selected Index Changed"
    ' used when user chooses a named style

    Private Sub lvNamedStyles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvNamedStyles.SelectedIndexChanged
        Dim sStyleName As String

        Try
            ' Selecting zero or several items leaves _oNamedStyle and the controls as they were.
            If lvNamedStyles.SelectedItems.Count = 1 Then
                sStyleName = Trim(lvNamedStyles.SelectedItems(0).Text)
                ' _oNamedStyle comes from the working copy, not from Database.NamedStyles. The
                ' edit handlers change that working-copy entry in place. A name missing from
                ' the working copy leaves _oNamedStyle Nothing, and edits are ignored until
                ' another style is chosen.
                _oNamedStyle = _oNamedStyles.Item(sStyleName)
                If _oNamedStyle Is Nothing Then Exit Sub
            Else
                Exit Sub

            End If

            If _oNamedStyle Is Nothing Then Exit Sub

            btnTextColor.BackColor = _oNamedStyle.TextColor
            ' Setting CheckState raises CheckedChanged when the state differs. _oNamedStyle is
            ' already assigned, so that handler writes Fill back and sets _blnChanged.
            If _oNamedStyle.Fill Then chkBoxFill.CheckState = CheckState.Checked Else chkBoxFill.CheckState = CheckState.Unchecked

            btnFillColor.BackColor = _oNamedStyle.FillColor
            ' The transparency controls show the alpha byte of each colour, from 0 to 255. For
            ' example, a fill colour with alpha 128 shows 128.
            Me.CtlFillTransparency.Value = _oNamedStyle.FillColor.A
            btnLineColor.BackColor = _oNamedStyle.LineColor
            Me.CtlLineTransparency.Value = _oNamedStyle.LineColor.A

            numUDLineWidth.Text = _oNamedStyle.LineWidth.ToString

            ' The layer shown is the style's own layer, else the database's active layer, else
            ' "0".
            If Not _oNamedStyle.Layer Is Nothing Then
                CtlLayerCombo1.Text = _oNamedStyle.Layer.Name
            ElseIf Not Database.ActiveLayer Is Nothing Then
                CtlLayerCombo1.Text = Database.ActiveLayer.Name
            Else
                CtlLayerCombo1.Text = "0"

            End If

            ' The six branches cover every DashStyle member, so the combo text always follows the
            ' selected style.
            Select Case _oNamedStyle.DashStyle
                Case System.Drawing.Drawing2D.DashStyle.Solid
                    cboDashStyle.Text = "Solid"
                Case System.Drawing.Drawing2D.DashStyle.Dash
                    cboDashStyle.Text = "Dash"
                Case System.Drawing.Drawing2D.DashStyle.DashDot
                    cboDashStyle.Text = "DashDot"
                Case System.Drawing.Drawing2D.DashStyle.DashDotDot
                    cboDashStyle.Text = "DashDotDot"
                Case System.Drawing.Drawing2D.DashStyle.Dot
                    cboDashStyle.Text = "Dot"
                Case System.Drawing.Drawing2D.DashStyle.Custom
                    cboDashStyle.Text = "Custom"
            End Select

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Builds a new style from the current control values. It sets neither Name nor TextColor. User
    ''' layers are searched before system layers, and a combo with no selection gets system layer
    ''' "0". If an exception occurs, the partly filled style is returned with layer "0".
    ''' </summary>
    Private Function _StyleMaker() As GraphicObjects.SMGraphicStyle
        Dim oStyle As New GraphicObjects.SMGraphicStyle
        Dim dDash As System.Drawing.Drawing2D.DashStyle

        Try
            oStyle.Fill = chkBoxFill.Checked
            oStyle.FillColor = btnFillColor.BackColor
            oStyle.LineColor = btnLineColor.BackColor
            oStyle.LineWidth = numUDLineWidth.Value
            oStyle.TextHeight = numUDTextHeight.Value

            ' When the text matches neither a user nor a system layer, Layer is left as the new
            ' style's default.
            If CtlLayerCombo1.SelectedIndex = -1 Then
                oStyle.Layer = SMDB.SystemLayers.Item("0")
            ElseIf Database.UserLayers.Contains(CtlLayerCombo1.Text) Then
                oStyle.Layer = Database.UserLayers.Item(CtlLayerCombo1.Text)
            ElseIf SMDB.SystemLayers.Contains(CtlLayerCombo1.Text) Then
                oStyle.Layer = SMDB.SystemLayers.Item(CtlLayerCombo1.Text)
            End If
            dDash = _getDashStyle()
            oStyle.DashStyle = dDash

            Return oStyle
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
            oStyle.Layer = SMDB.SystemLayers.Item("0")
            Return oStyle
        End Try

    End Function

    ''' <summary>
    ''' Converts the combo's selected text to a DashStyle. No selection, or an error, gives Solid.
    ''' Text that matches no branch leaves dDash at its default value, which is also Solid.
    ''' </summary>
    Private Function _getDashStyle() As System.Drawing.Drawing2D.DashStyle
        Dim sValue As String
        Dim dDash As System.Drawing.Drawing2D.DashStyle

        Try
            If Not cboDashStyle.SelectedItem Is Nothing Then
                sValue = cboDashStyle.SelectedItem.ToString
                Select Case sValue
                    Case "Solid"
                        dDash = System.Drawing.Drawing2D.DashStyle.Solid
                    Case "Dash"
                        dDash = System.Drawing.Drawing2D.DashStyle.Dash
                    Case "Dot"
                        dDash = System.Drawing.Drawing2D.DashStyle.Dot
                    Case "DashDot"
                        dDash = System.Drawing.Drawing2D.DashStyle.DashDot
                    Case "DashDotDot"
                        dDash = System.Drawing.Drawing2D.DashStyle.DashDotDot
                    Case "Custom"
                        dDash = System.Drawing.Drawing2D.DashStyle.Custom
                End Select

                Return dDash
            Else
                Return System.Drawing.Drawing2D.DashStyle.Solid
            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
            Return System.Drawing.Drawing2D.DashStyle.Solid
        End Try

    End Function

#Region "On Changed"

    ''' <summary>
    ''' Applies the chosen layer to the edited style. It does nothing while no style is bound or the
    ''' combo has no selection or no text. A name found in neither layer collection falls back to
    ''' the SYSTEM_LAYERNAME_ZERO system layer.
    ''' </summary>
    Private Sub lvCBO1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CtlLayerCombo1.SelectedIndexChanged
        Try
            If Not _oNamedStyle Is Nothing AndAlso CtlLayerCombo1.SelectedIndex <> -1 AndAlso Len(CtlLayerCombo1.Text) > 0 Then
                Dim sSelect As String = Trim(CtlLayerCombo1.Text)
                ' User layers are tried before system layers, so a user layer sharing a system
                ' layer's name wins. Layer changes set _blnChanged like the other edits.
                _blnChanged = True
                If Database.UserLayers.Contains(sSelect) Then
                    _oNamedStyle.Layer = (Database.UserLayers.Item(sSelect))
                ElseIf SMDB.SystemLayers.Contains(sSelect) Then
                    _oNamedStyle.Layer = (SMDB.SystemLayers.Item(sSelect))
                Else
                    _oNamedStyle.Layer = (SMDB.SystemLayers.Item(SYSTEM_LAYERNAME_ZERO))
                End If

                ' The same pattern appears in every handler below. A style whose name is missing
                ' from the working collection is added. Otherwise the changed value is assigned to
                ' the entry under that name, which keeps the collection in step even if that entry
                ' is a different object from _oNamedStyle.
                If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                    _oNamedStyles.Add(_oNamedStyle)
                Else
                    _oNamedStyles.Item(_oNamedStyle.Name).Layer = _oNamedStyle.Layer
                End If

            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the checkbox state into Fill on the edited style.
    ''' </summary>
    Private Sub chkBoxFull_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBoxFill.CheckedChanged
        Try
            If Not _oNamedStyle Is Nothing Then
                _blnChanged = True
                _oNamedStyle.Fill = chkBoxFill.Checked
                If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                    _oNamedStyles.Add(_oNamedStyle)
                Else
                    _oNamedStyles.Item(_oNamedStyle.Name).Fill = _oNamedStyle.Fill
                End If
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog opens even when no style is bound. Its result is then discarded because
    ''' _oNamedStyle is Nothing.
    ''' </summary>
    Private Sub btnFillColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFillColor.Click
        Try

            If colDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            If Not _oNamedStyle Is Nothing Then
                _blnChanged = True
                ' ColorDialog colours have alpha 255, so this also drops any fill
                ' transparency while the slider keeps its position.
                _oNamedStyle.FillColor = colDialog.Color
                btnFillColor.BackColor = colDialog.Color
                If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                    _oNamedStyles.Add(_oNamedStyle)
                Else
                    _oNamedStyles.Item(_oNamedStyle.Name).FillColor = _oNamedStyle.FillColor
                End If

            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the fill handler, this replaces the line colour's alpha with the dialog's opaque
    ''' value.
    ''' </summary>
    Private Sub btnLineColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLineColor.Click
        Try

            If colDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            If Not _oNamedStyle Is Nothing Then
                _blnChanged = True
                _oNamedStyle.LineColor = colDialog.Color
                btnLineColor.BackColor = colDialog.Color

                If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                    _oNamedStyles.Add(_oNamedStyle)
                Else
                    _oNamedStyles.Item(_oNamedStyle.Name).LineColor = _oNamedStyle.LineColor
                End If

            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the picked colour as TextColor and mirrors it on the button, which shows the current
    ''' text colour.
    ''' </summary>
    Private Sub btnTextColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextColor.Click
        Try
            If colDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            If Not _oNamedStyle Is Nothing Then
                _blnChanged = True
                ' The text colour becomes the colour picked in the dialog.
                _oNamedStyle.TextColor = colDialog.Color
                btnTextColor.BackColor = colDialog.Color
                If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                    _oNamedStyles.Add(_oNamedStyle)
                Else
                    _oNamedStyles.Item(_oNamedStyle.Name).TextColor = _oNamedStyle.TextColor
                End If

            End If

        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the combo's display text to a DashStyle through _types, then stores it on the edited
    ''' style and in the working collection.
    ''' </summary>
    Private Sub cboDashStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDashStyle.SelectedIndexChanged
        Dim sValue As String
        Dim dDash As System.Drawing.Drawing2D.DashStyle

        Try
            If Not cboDashStyle.SelectedItem Is Nothing Then
                If Not _oNamedStyle Is Nothing Then


                    ' For a key not in _types, StringDictionary returns Nothing. That matches no
                    ' Case, so dDash stays at its default, Solid.
                    sValue = _types.Item(cboDashStyle.SelectedItem.ToString)

                    Select Case sValue
                        Case "Solid"
                            dDash = System.Drawing.Drawing2D.DashStyle.Solid
                        Case "Dash"
                            dDash = System.Drawing.Drawing2D.DashStyle.Dash
                        Case "Dot"
                            dDash = System.Drawing.Drawing2D.DashStyle.Dot
                        Case "DashDot"
                            dDash = System.Drawing.Drawing2D.DashStyle.DashDot
                        Case "DashDotDot"
                            dDash = System.Drawing.Drawing2D.DashStyle.DashDotDot
                        Case "Custom"
                            dDash = System.Drawing.Drawing2D.DashStyle.Custom
                    End Select

                    _blnChanged = True
                    _oNamedStyle.DashStyle = dDash
                    If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                        _oNamedStyles.Add(_oNamedStyle)
                    Else
                        _oNamedStyles.Item(_oNamedStyle.Name).DashStyle = _oNamedStyle.DashStyle
                    End If
                End If
            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the fill colour from the button's RGB and the new alpha, then stores it as the
    ''' style's FillColor.
    ''' </summary>
    Private Sub CtlFillTransparencyBoxValue_Changed(ByVal value As Single) Handles CtlFillTransparency.ValueChanged
        Try
            If Not Me._oNamedStyle Is Nothing Then
                Me._blnChanged = True
                Dim tempColor As Color = Me.btnFillColor.BackColor
                Dim newAlpha As Byte
                ' CByte rounds to the nearest whole number, and exact halves go to the even
                ' number. So 128.4 gives 128 and 128.5 gives 128. Values outside 0 to 255 raise an
                ' OverflowException, which goes to the handler.
                newAlpha = CByte(value)

                ' For example, red (255, 0, 0) with value 64 becomes FromArgb(64, 255, 0, 0): the
                ' same hue with alpha 64.
                Me.btnFillColor.BackColor = System.Drawing.Color.FromArgb(newAlpha, tempColor.R, tempColor.G, tempColor.B)
                Me._oNamedStyle.FillColor = Me.btnFillColor.BackColor
                Me.btnFillColor.BackColor = Me.btnFillColor.BackColor

                If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                    _oNamedStyles.Add(_oNamedStyle)
                Else
                    _oNamedStyles.Item(_oNamedStyle.Name).FillColor = _oNamedStyle.FillColor
                End If

            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the fill handler, but for the line colour. RGB is taken from the line button and the
    ''' result is stored as LineColor.
    ''' </summary>
    Private Sub CtlLineTransparencyBoxValue_Changed(ByVal value As Single) Handles CtlLineTransparency.ValueChanged
        Try
            If Not Me._oNamedStyle Is Nothing Then
                Me._blnChanged = True
                Dim tempColor As Color = Me.btnLineColor.BackColor
                Dim newAlpha As Byte
                newAlpha = CByte(value)

                Me.btnLineColor.BackColor = System.Drawing.Color.FromArgb(newAlpha, tempColor.R, tempColor.G, tempColor.B)
                Me._oNamedStyle.LineColor = Me.btnLineColor.BackColor

                If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                    _oNamedStyles.Add(_oNamedStyle)
                Else
                    _oNamedStyles.Item(_oNamedStyle.Name).LineColor = _oNamedStyle.LineColor
                End If

            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the text height control's value on the edited style and in the working collection.
    ''' </summary>
    Private Sub numUDTextHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numUDTextHeight.ValueChanged
        Try
            If Not _oNamedStyle Is Nothing Then
                _blnChanged = True
                _oNamedStyle.TextHeight = numUDTextHeight.Value
                If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                    _oNamedStyles.Add(_oNamedStyle)
                Else
                    _oNamedStyles.Item(_oNamedStyle.Name).TextHeight = _oNamedStyle.TextHeight
                End If

            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The control's range of 0 to 1000 with two decimals, set in the constructor, bounds the width
    ''' stored here.
    ''' </summary>
    Private Sub numUDLineWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numUDLineWidth.ValueChanged
        Try
            If Not _oNamedStyle Is Nothing Then
                _blnChanged = True
                _oNamedStyle.LineWidth = numUDLineWidth.Value()
                If Not _oNamedStyles.Contains(_oNamedStyle.Name) Then
                    _oNamedStyles.Add(_oNamedStyle)
                Else
                    _oNamedStyles.Item(_oNamedStyle.Name).LineWidth = _oNamedStyle.LineWidth
                End If

            End If
        Catch ex As Exception
            ExHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Source of translated captions. Nothing means no translation is done.
    ''' </summary>
    Private _oClientDB As IFenlazoCentralDatabase

    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return _oClientDB
        End Get
        Set(ByVal Value As IFenlazoCentralDatabase)
            _oClientDB = Value
            ' Captions are translated only when a non-null database is assigned. Setting the
            ' property to Nothing leaves the current captions as they are.
            If Not (Value) Is Nothing Then
                TranslateGUI()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the form title, the line colour label and the fill checkbox are translated. Every other
    ''' caption keeps its designer text.
    ''' </summary>
    Private Sub TranslateGUI()
        Try

            Me.Text = Me.TranslateMapItem("GRPR_NMESTYLES_91")
            Me.lblLineColor.Text = Me.TranslateMapItem("GRPR_LINE_95")
            Me.chkBoxFill.Text = Me.TranslateMapItem("GRPR_FILL_93")

        Catch ex As Exception
            Me.ExHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Without a ClientDB, the key itself is returned. For example, "GRPR_FILL_93" comes back
    ''' unchanged.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            If Not Me.ClientDB Is Nothing Then
                Return Me.ClientDB.TranslateMapItem(key)
            Else : Return key
            End If
        Catch ex As Exception
            ' A failed lookup returns an empty string, so a caller would set that caption to blank
            ' text.
            Return ""
        End Try
    End Function
End Class

#End Region
