' Lists every non-deleted site of a system in a grid and lets the user pick a map for each site
' through a combo editor laid over the grid cell. Setting SystemReference rebuilds the list of
' MapAssigner rows, binds it to the grid and fills the combo with the system's non-deleted maps.
' InitializeRow tags each row with its site. BeforeEnterEditMode records that site and moves the
' combo over the cell. SelectionChangeCommitted writes the chosen map back to the recorded site,
' so it depends on that earlier call. Column captions come from TranslateMapItem.
Option Compare Text
Option Strict Off
Option Explicit On


Imports IMSCore.CoreFramework
Imports GenericCommManager.mdlDeclarations
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports ControllerEmulation.SharedLib
Imports Infragistics.Win.UltraWinEditors
Imports L337Toolkit

Public Class ctlMapAssignments
    Implements IMapTranslation

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' The combo starts hidden and is shown only while a map cell is being edited.
            UltraComboEditorMaps.Visible = False
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    Private WithEvents _systemReference As IMMSSystem

    Public Property SystemReference() As IMMSSystem
        Get
            Return Me._systemReference
        End Get
        Set(ByVal value As IMMSSystem)
            _systemReference = value
            ' Assigning a system rebuilds the rows and the map choices at once, so a new
            ' assignment replaces whatever the grid showed before.
            _showActionBars()
        End Set
    End Property
    ''' <summary>
    ''' One MapAssigner per non-deleted site, in SystemSites order. It is also the grid's data
    ''' source, so grid row indexes match positions in this list.
    ''' </summary>
    Private mappers As List(Of MapAssigner) = New List(Of MapAssigner)
    Private m_UnexpectedExceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlMapAssignments")

    Private Sub _showActionBars()


        Try
            If _systemReference IsNot Nothing Then
                ' A fresh list is built on each assignment so rebinding shows only the current
                ' system's sites.
                mappers = New List(Of MapAssigner)

                'Loop through all the sites 
                Dim site As SiteBase
                Dim asignment As MapAssigner
                For Each site In Me.SystemReference.SystemSites
                    If site.DataStatus <> DataStatus_e.IsDeleted Then
                        asignment = New MapAssigner(site)
                        mappers.Add(asignment)
                    End If
                Next

                ' Binding the grid raises InitializeLayout and InitializeRow, which read mappers
                ' and the combo.
                Me.grdMapAssignments.DataSource = mappers

                ' Making the combo a child of the grid means the cell rectangles used in
                ' BeforeEnterEditMode are already in the combo's coordinate space.
                Me.grdMapAssignments.Controls.Add(UltraComboEditorMaps)

                Dim bs As New BindingSource
                Dim thelist As List(Of SMMapReference) = New List(Of SMMapReference)

                ' Deleted maps are left out, so they can't be chosen for a site.
                For Each m As SMMapReference In CType(_systemReference.Maps, List(Of SMMapReference))
                    If m.DataStatus <> DataStatus_e.IsDeleted Then

                        thelist.Add(m)
                    End If
                Next
                bs.DataSource = thelist
                Me.UltraComboEditorMaps.DataSource = bs
                Me.UltraComboEditorMaps.DisplayMember = "MapName"

            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Hides the overlay combo whenever the grid is about to leave the current cell, so the combo
    ''' never stays over a cell it no longer belongs to.
    ''' </summary>
    Private Sub grdMapAssignments_BeforeCellActivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdMapAssignments.BeforeCellDeactivate
        Try
            If Me.UltraComboEditorMaps.Visible Then
                Me.UltraComboEditorMaps.Visible = False
            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The site of the row being edited. It is shared between BeforeEnterEditMode, which sets it,
    ''' and SelectionChangeCommitted, which writes to it.
    ''' </summary>
    Private m_activeSiteForComboEditorMap As SiteBase = Nothing
    Private Sub grdMapAssignments_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles grdMapAssignments.BeforeEnterEditMode
        Dim cellUIElement As Infragistics.Win.UIElement
        Dim theCol As String

        Try
            With Me.grdMapAssignments
                cellUIElement = CType(.ActiveCell, UltraGridCell).GetUIElement()
                theCol = .ActiveCell.Column.Key

                ' Cleared first so a site from an earlier row can't receive the next selection.
                m_activeSiteForComboEditorMap = Nothing
                If Not .ActiveRow.Tag Is Nothing Then
                    m_activeSiteForComboEditorMap = CType(.ActiveRow.Tag, SiteBase)
                End If


                ' Rows without a site tag keep the grid's normal edit mode, because the cancel
                ' below is never reached.
                If m_activeSiteForComboEditorMap Is Nothing Then
                    Exit Sub
                End If
                ' Cancels the grid's own editor; for site rows the overlaid combo is the only way
                ' to edit.
                e.Cancel = True


                Select Case theCol
                    ' The FullName column gets no combo, and since editing was cancelled above, it
                    ' can't be edited at all.
                    Case "FullName"
                    Case Else
                        With Me.UltraComboEditorMaps

                            .Location = New System.Drawing.Point(cellUIElement.RectInsideBorders.Left, cellUIElement.RectInsideBorders.Top)

                            .Height = cellUIElement.RectInsideBorders.Height
                            .Width = cellUIElement.RectInsideBorders.Width

                            ' Shows the site's current map so the combo opens on the existing
                            ' assignment.
                            .Text = m_activeSiteForComboEditorMap.MapReference.ToString()

                            .Visible = True
                        End With
                End Select

            End With
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub grdMapAssignments_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles grdMapAssignments.InitializeLayout
        Try

            With Me.grdMapAssignments

                ' With nothing bound, only the unbound columns are cleared and layout stops.
                If .DataSource Is Nothing Then
                    .DisplayLayout.Bands(0).Columns.ClearUnbound()

                    Exit Sub
                End If


                ' Only the top band is shown; every child band from index 1 up is hidden.
                If .DisplayLayout.Bands.Count > 1 Then
                    For i As Integer = 0 To .DisplayLayout.Bands.Count - 1
                        If i > 0 Then
                            .DisplayLayout.Bands(i).Hidden = True
                        End If
                    Next 'i
                End If

                For Each col As UltraGridColumn In Me.grdMapAssignments.DisplayLayout.Bands(0).Columns

                    ' Only DisplayText and MapReference stay visible. DisplayText is disabled, so
                    ' MapReference is the only cell that can enter edit mode and bring up the
                    ' combo.
                    If String.Compare(col.Key, "DisplayText", True) = 0 Then
                        col.Hidden = False
                        col.Header.Caption = TranslateMapItem("LNKER_STENAME_83")
                        col.CellActivation = Activation.Disabled
                        col.Header.VisiblePosition = 1
                        ' The name column takes half the control's width, for example 200 pixels
                        ' when the control is 400 wide.
                        col.Width = CType(Me.Width / 2, Integer)
                    ElseIf String.Compare(col.Key, "MapReference", True) = 0 Then
                        col.Hidden = False
                        col.Header.Caption = TranslateMapItem("MASS_GRDINIT_197")
                        col.CellActivation = Activation.AllowEdit
                        col.Header.VisiblePosition = 2
                    Else
                        col.Hidden = True
                    End If

                Next 'col


            End With


        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub grdMapAssignments_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles grdMapAssignments.InitializeRow

        Try
            If Me.SystemReference Is Nothing Then Exit Sub


            Dim mapper As MapAssigner

            ' Looks up the wrapper by row position, which works only because the grid is bound to
            ' this same list.
            mapper = mappers(e.Row.Index)

            If Not mapper Is Nothing Then

                'put the site into the row object
                e.Row.Tag = mapper.ClientObject

                ' Hides a row whose site has been marked deleted since the list was built.
                If Not mapper.ClientObject Is Nothing AndAlso TypeOf (mapper.ClientObject) Is SiteBase Then
                    If CType(mapper.ClientObject, SiteBase).DataStatus = DataStatus_e.IsDeleted Then
                        e.Row.Hidden = True
                    Else
                        e.Row.Hidden = False
                    End If
                End If
                ' Two pixels taller than the combo so the overlaid combo fits inside the cell.
                e.Row.Height = Me.UltraComboEditorMaps.Height + 2
            End If
        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)


        End Try

    End Sub


    Private Sub UltraComboEditorMaps_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraComboEditorMaps.SelectionChangeCommitted
        Try
            Dim selectedvalue As Object
            selectedvalue = Me.UltraComboEditorMaps.SelectedItem
            ' SelectedItem is a ValueListItem whose ListObject is the SMMapReference from the
            ' bound list.
            If Not selectedvalue Is Nothing AndAlso TypeOf selectedvalue Is ValueListItem Then

                Dim vli As ValueListItem = CType(selectedvalue, ValueListItem)
                ' A map is assigned only when edit mode has recorded a site; otherwise the
                ' selection is ignored.
                If Not vli.ListObject Is Nothing AndAlso TypeOf vli.ListObject Is SMMapReference AndAlso Not m_activeSiteForComboEditorMap Is Nothing Then
                    m_activeSiteForComboEditorMap.MapReference = CType(vli.ListObject, SMMapReference)

                    ' The system is told after the site's map changes so dependents can refresh.
                    _systemReference.SignalMapRefresh()
                End If
            End If

        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Sub UltraComboEditorMaps_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

        Catch ex As Exception
            m_UnexpectedExceptionHandler.HandleException(ex, True)

        End Try
    End Sub

    ''' <summary>
    ''' Returns the system's translation of the key. With no system set, the key itself comes back,
    ''' so "MASS_GRDINIT_197" stays unchanged. If translation throws, an empty string is returned.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation.TranslateMapItem
        Dim retstring As String

        Try
            If Not SystemReference Is Nothing Then
                retstring = _systemReference.TranslateMapItem(key)
            Else
                retstring = key
            End If

        Catch ex As Exception
            retstring = ""
        End Try

        Return retstring
    End Function

End Class
