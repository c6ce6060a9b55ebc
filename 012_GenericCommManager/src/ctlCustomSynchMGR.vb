' User control that lists the items of a CustomSynchMGR in an Infragistics grid and tracks which
' row the user has selected. Assigning SyncMGR binds the grid to the manager's ToArray result.
' Each ItemStatusChange raised by that manager rebinds the grid. Grid activation events record the
' selected row index, which each rebind resets to 0. InitializeLayout orders and sizes the columns
' after a non-empty bind.
Imports Infragistics.Win.UltraWinGrid

Public Class ctlCustomSynchMGR
    Private Delegate Sub PopulateDelegate()

    ''' <summary>
    ''' Declared WithEvents, so assigning a new manager moves the ItemStatusChange handler from the
    ''' old instance to the new one.
    ''' </summary>
    Private WithEvents _syncMGR As mdlDeclarations.CustomSynchMGR
    Private _activeRowIndex As Integer

    Private _ex As New L337Toolkit.UnexpectedExceptionHandler("ctlCustomSynchMGR")

    Public Sub New()
        InitializeComponent()
    End Sub


    Public Property SyncMGR() As mdlDeclarations.CustomSynchMGR
        Get
            Return _syncMGR
        End Get
        Set(ByVal value As mdlDeclarations.CustomSynchMGR)
            _syncMGR = value
            ' Assigning Nothing also goes through Populate, which clears the grid.
            Populate()
        End Set
    End Property

    Private Sub Populate()
        Try
            UltraGrid1.SuspendLayout()
            ' Rebinding discards the old rows, so the selection index starts again at the first
            ' row.
            _activeRowIndex = 0
            If Not _syncMGR Is Nothing Then
                UltraGrid1.DataSource = Nothing
                UltraGrid1.DataSource = _syncMGR.ToArray
            Else
                UltraGrid1.DataSource = Nothing
            End If
        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        Finally
            ' Layout resumes in Finally, so the grid is not left suspended if binding throws.
            UltraGrid1.ResumeLayout()
        End Try
    End Sub


    ''' <summary>
    ''' Every status change rebinds the whole grid, so ActiveRowIndex returns to 0 each time.
    ''' </summary>
    Private Sub _syncMGR_ItemStatusChange(ByVal sender As Object, ByRef syncItem As mdlDeclarations.CustomSynchMGRItem) Handles _syncMGR.ItemStatusChange
        Try
            Me.Populate()
        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        End Try
    End Sub


    Public ReadOnly Property GridObject() As Object
        Get
            Return Me.UltraGrid1
        End Get
    End Property

    Public Property ActiveRowIndex() As Integer
        Get
            Return _activeRowIndex
        End Get
        Set(ByVal value As Integer)
            _activeRowIndex = value
        End Set
    End Property
    Private Sub UltraGrid1_AfterCellActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.AfterCellActivate
        Try
            Me.ActiveRowIndex = UltraGrid1.ActiveCell.Row.Index
        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        End Try

    End Sub

    Private Sub UltraGrid1_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.AfterRowActivate
        Try

            Me.ActiveRowIndex = UltraGrid1.ActiveRow.Index
        Catch ex As Exception

        End Try

    End Sub

    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        Try
            ' InitializeLayout also fires when Populate clears the data source, and the named
            ' column lookups below need bound columns.
            If UltraGrid1.DataSource Is Nothing Then Return
            e.Layout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect

            With UltraGrid1.DisplayLayout.Bands(0)
                ' The columns are looked up by the bound item's property names, which no
                ' language changes.
                .Columns("DBName").Header.VisiblePosition = 1
                .Columns("FilePath").Header.VisiblePosition = 2
                .Columns("StartTime").Header.VisiblePosition = 3
                .Columns("Status").Header.VisiblePosition = 4
                .Columns("TimeOverride").Header.VisiblePosition = 5

                ' Widths are fractions of the grid width, 85% in all. For example, an 800-pixel
                ' grid gives DBName 160, Status 120, FilePath 280 and StartTime 120. TimeOverride
                ' keeps its default width.
                .Columns("DBName").Width = CInt(UltraGrid1.Width * 0.2)
                .Columns("Status").Width = CInt(UltraGrid1.Width * 0.15)
                .Columns("FilePath").Width = CInt(UltraGrid1.Width * 0.35)
                .Columns("StartTime").Width = CInt(UltraGrid1.Width * 0.15)
            End With
        Catch ex As Exception
            Me._ex.HandleException(ex, True)
        End Try

    End Sub
End Class
