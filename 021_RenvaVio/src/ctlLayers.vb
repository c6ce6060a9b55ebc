' Shows the layers of the active drawing database in a grid and lets the user add, rename and
' delete user layers. When the system raises MapDBActivated, or the layer manager raises
' RefreshAllLayers, ReBindGrid rebuilds the shared layers list and rebinds the grid. After
' binding, InitializeRow tags each row with its layer, and BeforeEnterEditMode reads that tag to
' lock system layers and set the Delete button. Add and Delete change Database.UserLayers and then
' call the layer manager's RefreshLayers, so Database must be set before either button is used.
' Option Compare Text makes plain "=" string tests here case-insensitive.
Option Compare Text

Imports System.Collections.Generic
Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.Events
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database

Public Class ctlLayers

    ''' <summary>
    ''' Set from MapDBActivated. Add, Delete, name generation and the in-use scan all read it.
    ''' </summary>
    Dim m_database As SMDB
    Private m_HandleException As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlLayers")
    ''' <summary>
    ''' WithEvents so that its RefreshAllLayers event rebinds the grid. Add and Delete pass this
    ''' control to its RefreshLayers.
    ''' </summary>
    Private WithEvents m_LMGR As New LayerMGR
    ''' <summary>
    ''' WithEvents so that MapDBActivated on the assigned system swaps the database and rebinds the
    ''' grid.
    ''' </summary>
    Private WithEvents _systemReference As IMSCore.CoreFramework.IMMSSystem
    Private myLayer As SMLayer

    ''' <summary>
    ''' Bound to the grid; InitializeRow tags each row with its bound item. List order: system
    ''' layers first, then user layers.
    ''' </summary>
    Private layers As List(Of Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMLayer) = New List(Of Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMLayer)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property Database() As SMDB
        Get
            Return m_database
        End Get
        Set(value As SMDB)
            m_database = value
        End Set
    End Property

    Public Property SystemReference() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return _systemReference
        End Get
        Set(value As IMSCore.CoreFramework.IMMSSystem)
            _systemReference = value
        End Set
    End Property

    ''' <summary>
    ''' Clears and refills the one list the grid is bound to, so rows always reflect the current
    ''' Database. With no Database the grid is bound to an empty list.
    ''' </summary>
    Private Sub ReBindGrid()
        Try
            layers.Clear()
            If Not Database Is Nothing Then
                ' Add the System Layers:
                Dim tempLayer As SMLayer
                ' System layers come from the shared SMDB.SystemLayers, not from the current
                ' Database, so they are listed even though each database keeps only its own user
                ' layers.
                For Each tempLayer In SMDB.SystemLayers.SortedValuesByType
                    ' Control zone layers are left out of the grid.
                    If Not TypeOf (tempLayer) Is SMControlZoneLayer Then
                        layers.Add(tempLayer)
                    End If
                Next
                ' Add the User Layers:
                For Each tempLayer In Database.UserLayers.Values
                    layers.Add(tempLayer)
                Next
            End If

            ' The same list instance is assigned again. DataBind makes the grid read its new
            ' contents.
            gridLayers.DataSource = layers
            gridLayers.DataBind()
        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns pName if it is free, otherwise appends pStep and counts up until a free name is
    ''' found. Example: "New Layer " and "New Layer 1" exist, "New Layer 2" does not, so the call
    ''' with step 1 recurses once and returns "New Layer 2".
    ''' </summary>
    Private Function GetNewLayerName(ByVal pName As String, ByVal pStep As Integer) As String
        Dim name As String
        Try
            If Not Database.UserLayers.Contains(pName) Then
                name = pName
                Return name
            Else
                Dim tempName As String = pName & pStep.ToString
                If Not Database.UserLayers.Contains(tempName) Then
                    name = tempName
                    Return name
                Else
                    pStep += 1
                    Return GetNewLayerName(pName, pStep)
                End If
            End If
        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Creates a user layer with a free default name, adds it to the database, then asks the layer
    ''' manager to refresh. Errors go to the caller, btnAdd_Click, which handles them.
    ''' </summary>
    Private Sub AddLayer()
        Try
            Dim tempName As String
            tempName = GetNewLayerName("New Layer ", 1)
            Dim tempLayer As SMLayer
            tempLayer = New SMLayer(tempName, eLayerType.User)
            Database.UserLayers.Add(tempLayer)
            m_LMGR.RefreshLayers(Me)

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub gridLayers_InitializeRow(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridLayers.InitializeRow
        Try

        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Try
            AddLayer()

            ' Assumes the new layer is now the last row, because ReBindGrid appends user layers
            ' after system layers. The Name cell is then activated so the user can type the name
            ' straight away.
            gridLayers.Rows(gridLayers.Rows.Count - 1).Activate()
            gridLayers.Rows(gridLayers.Rows.Count - 1).Cells("Name").Activate()
            gridLayers.PerformAction(CType(24, Infragistics.Win.UltraWinGrid.UltraGridAction))

        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A newly activated map database replaces the current one, and the grid is rebuilt for it.
    ''' </summary>
    Private Sub _systemReference_MapDBActivated(ByVal sender As Object, ByVal pDB As SMDB) Handles _systemReference.MapDBActivated
        Try
            Database = pDB
            ReBindGrid()
        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub gridLayers_BeforeEnterEditMode(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles gridLayers.BeforeEnterEditMode
        Try
            ' myLayer is set only here. It names the row that last tried to enter edit mode.
            myLayer = CType(gridLayers.ActiveRow.Tag, SMLayer)

            ' A row with no layer tag cannot be edited. System layers are locked and also turn the
            ' Delete button off. The button state changes only when a row tries to enter edit
            ' mode.
            If Not myLayer Is Nothing Then
                If myLayer.LayerType = eLayerType.System Then
                    btnDelete.Enabled = False
                    e.Cancel = True
                Else
                    btnDelete.Enabled = True
                    e.Cancel = False
                End If
            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hides every bound column, then shows only Name, LayerType and LayerOn with captions. The
    ''' lookups by name throw, and go to the handler, if the layer type has no such property.
    ''' </summary>
    Private Sub gridLayers_InitializeLayout(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles gridLayers.InitializeLayout
        Try
            ' Layout is skipped until a data source with columns is bound.
            If gridLayers.DataSource Is Nothing Then Exit Sub
            If gridLayers.DisplayLayout.Bands(0).Columns.Count = 0 Then Exit Sub
            If gridLayers.DataSource Is Nothing Then
                e.Layout.Bands(0).Columns.ClearUnbound()
            Else
                For i As Integer = 0 To gridLayers.DisplayLayout.Bands(0).Columns.Count - 1
                    gridLayers.DisplayLayout.Bands(0).Columns(i).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Center
                    gridLayers.DisplayLayout.Bands(0).Columns(i).Hidden = True
                Next i

                gridLayers.DisplayLayout.Bands(0).Columns("Name").Hidden = False
                gridLayers.DisplayLayout.Bands(0).Columns("Name").Header.VisiblePosition = 1
                gridLayers.DisplayLayout.Bands(0).Columns("Name").Header.Caption = "Layer Name"

                gridLayers.DisplayLayout.Bands(0).Columns("LayerType").Hidden = False
                gridLayers.DisplayLayout.Bands(0).Columns("LayerType").Header.VisiblePosition = 2
                gridLayers.DisplayLayout.Bands(0).Columns("LayerType").Header.Caption = "Type"

                gridLayers.DisplayLayout.Bands(0).Columns("LayerOn").Hidden = False
                gridLayers.DisplayLayout.Bands(0).Columns("LayerOn").Header.VisiblePosition = 3
                gridLayers.DisplayLayout.Bands(0).Columns("LayerOn").Header.Caption = "Visible"

                gridLayers.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns

                Dim propList As New Infragistics.Win.ValueList
                ' Builds a drop-down that maps each eLayerType value to display text. Only User
                ' and System are given text here.
                Dim lTypes() As eLayerType = System.Enum.GetValues(GetType(eLayerType))
                Dim tempText As String
                For i As Integer = 0 To lTypes.Length - 1
                    Select Case lTypes(i)
                        Case eLayerType.User
                            tempText = "User"
                        Case eLayerType.System
                            tempText = "System"
                    End Select
                    propList.ValueListItems.Add(lTypes(i), tempText)
                Next i

                gridLayers.DisplayLayout.Bands(0).Columns("LayerType").ValueList = propList
                gridLayers.DisplayLayout.Bands(0).Columns("LayerType").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList

                ' LayerOn is shown as a check box, so layer visibility can be toggled in the grid.
                gridLayers.DisplayLayout.Bands(0).Columns("LayerOn").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox
            End If
        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Every layer refresh raised by the manager rebuilds the grid from the database.
    ''' </summary>
    Private Sub m_LMGR_RefreshAllLayers(ByVal sender As Object) Handles m_LMGR.RefreshAllLayers
        Try
            ReBindGrid()
        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a layer may be deleted. Layer "0" and any shared system layer give
    ''' System_Layer. Any model space entity, object or subgroup boundary on the layer gives In_Use.
    ''' Otherwise the result is User_Layer, which is also the result when there is no Database.
    ''' </summary>
    Private Function DeleteValidLayer(ByVal pLayerName As String) As eLayerDeletionCode
        Dim aValidToDelete As Boolean = True

        Try
            ' Don't delete the "0" Layer:
            If pLayerName = SMDeclarations.SYSTEM_LAYERNAME_ZERO Then
                DeleteValidLayer = eLayerDeletionCode.System_Layer
                Exit Function
            End If

            ' Don't delete any of the System Layers
            If SMDB.SystemLayers.Contains(pLayerName) Then
                DeleteValidLayer = eLayerDeletionCode.System_Layer
                Exit Function
            End If

            Dim tempDB As SMDB

            ' Don't Delete layers where an object is assigned to them:
            tempDB = Database
            If Not tempDB Is Nothing Then

                Dim tempAtt As SMGraphicObject

                ' Check layers on ModelSpace Entities:
                For Each tempAtt In tempDB.ModelSpaceEntities.Values
                    If Not tempAtt Is Nothing Then
                        If Not tempAtt.GraphicProperties.Layer Is Nothing Then
                            ' String.Compare is not affected by Option Compare Text, so this name
                            ' match is case-sensitive.
                            If String.Compare(tempAtt.GraphicProperties.Layer.Name, pLayerName) = 0 Then
                                DeleteValidLayer = eLayerDeletionCode.In_Use
                                Exit Function
                            End If
                        Else
                            ' During the scan, an item with no layer is given layer "0". This
                            ' changes the database even when deletion is later refused. Items
                            ' after the first match are not visited.
                            tempAtt.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                        End If
                    End If
                Next

                ' Check layers on ModelSpace Objects:
                For Each tempAtt In tempDB.ModelSpaceObjects.Values
                    If Not tempAtt Is Nothing Then
                        If Not tempAtt.GraphicProperties.Layer Is Nothing Then
                            If String.Compare(tempAtt.GraphicProperties.Layer.Name, pLayerName) = 0 Then
                                DeleteValidLayer = eLayerDeletionCode.In_Use
                                Exit Function
                            End If
                        Else
                            tempAtt.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                        End If
                    End If
                Next

                ' Check layers on the SubGroup Boundaries:
                For Each tempAtt In tempDB.ModelSpaceSubGroupBoundaries.Values
                    If Not tempAtt Is Nothing Then
                        If Not tempAtt.GraphicProperties.Layer Is Nothing Then
                            If String.Compare(tempAtt.GraphicProperties.Layer.Name, pLayerName) = 0 Then
                                DeleteValidLayer = eLayerDeletionCode.In_Use
                                Exit Function
                            End If
                        Else
                            tempAtt.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                        End If
                    End If
                Next

                ' Check for layers on block definitions:
                Dim blckDef As SMBasicBlockDefinition
                For Each blckDef In tempDB.BlockLibrary.Blocks.Values
                    ' Items inside block definitions never block deletion. Those on the layer, or
                    ' on no layer, are moved to layer "0" instead. Because an In_Use match exits
                    ' earlier, this only runs when no model space item uses the layer.
                    For Each tempAtt In blckDef.GraphicItems.Items
                        If Not tempAtt.GraphicProperties.Layer Is Nothing Then
                            If String.Compare(tempAtt.GraphicProperties.Layer.Name, pLayerName) = 0 Then
                                tempAtt.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                            End If
                        Else
                            tempAtt.GraphicProperties.Layer = SMDB.SystemLayers(SMDeclarations.SYSTEM_LAYERNAME_ZERO)
                        End If
                    Next tempAtt
                Next blckDef
            End If
            If aValidToDelete = True Then
                DeleteValidLayer = eLayerDeletionCode.User_Layer
                Exit Function
            Else
                DeleteValidLayer = eLayerDeletionCode.In_Use
                Exit Function

            End If
        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' Deletes the active row's layer only when DeleteValidLayer returns User_Layer. For the other
    ''' two codes the user is told why, and any other code does nothing.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            If Not gridLayers.ActiveRow Is Nothing Then
                ' A row without a layer Tag makes the Name access throw, which goes to the
                ' handler below.
                Dim tempLayer As SMLayer = CType(gridLayers.ActiveRow.Tag, SMLayer)
                Dim tempResp As Fenlazo.Surveyor.SurveyorGraphics.Tools.eLayerDeletionCode = DeleteValidLayer(tempLayer.Name)
                Select Case tempResp
                    Case Fenlazo.Surveyor.SurveyorGraphics.Tools.eLayerDeletionCode.User_Layer
                        ' The layer is removed by name, then the manager refresh rebuilds the grid
                        ' without it.
                        Database.UserLayers.Remove(tempLayer.Name)
                        m_LMGR.RefreshLayers(Me)

                    Case Fenlazo.Surveyor.SurveyorGraphics.Tools.eLayerDeletionCode.In_Use
                        MsgBox("You cannot delete In-Use Layers!", MsgBoxStyle.Information)

                    Case Fenlazo.Surveyor.SurveyorGraphics.Tools.eLayerDeletionCode.System_Layer
                        MsgBox("You cannot delete System Layers!", MsgBoxStyle.Information)
                End Select
            End If
        Catch ex As Exception
            m_HandleException.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A second handler for the same Click event. Its body is empty.
    ''' </summary>
    Private Sub btnDelete_Click_1(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tags each row with its bound SMLayer. BeforeEnterEditMode and btnDelete_Click rely on this
    ''' tag.
    ''' </summary>
    Private Sub gridLayers_InitializeRow_1(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridLayers.InitializeRow
        Try
            Try
                With e.Row
                    ' The layer is the row's bound list object, so sorting or hiding rows does
                    ' not change it. A failed lookup leaves Tag empty, and BeforeEnterEditMode
                    ' then refuses editing.
                    .Tag = e.Row.ListObject
                End With
            Catch ex As Exception
                m_HandleException.HandleException(ex, True)
            End Try
        Catch ex As Exception

        End Try
    End Sub


End Class
