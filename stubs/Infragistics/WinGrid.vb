' Stands in for Infragistics.Win.UltraWinGrid (Infragistics NetAdvantage WinForms, not to be had here): the grid,
' its layout, bands, columns, rows, cells and events that IMMS uses. The grid shows its DataSource's rows and columns
' in a Windows Forms DataGridView and raises the row and cell events the program handles.
Imports System.ComponentModel
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinGrid
    Public Enum Activation
        AllowEdit = 0
        ActivateOnly = 1
        NoEdit = 2
        Disabled = 3
    End Enum
    Public Enum AllowAddNew
        [Default] = 0
        No = 1
        Yes = 2
        TemplateOnBottom = 3
    End Enum
    Public Enum AllowColMoving
        [Default] = 0
        NotAllowed = 1
        WithinBand = 2
    End Enum
    Public Enum AllowColSizing
        [Default] = 0
        None = 1
        Free = 2
        Synchronized = 3
    End Enum
    Public Enum AllowColSwapping
        [Default] = 0
        NotAllowed = 1
        WithinBand = 2
    End Enum
    Public Enum AllowMultiCellOperation
        [Default] = 0
        None = 1
        All = 2
    End Enum
    Public Enum AutoFitStyle
        None = 0
        ResizeAllColumns = 1
        ExtendLastColumn = 2
    End Enum
    Public Enum ButtonDisplayStyle
        OnMouseEnter = 0
        Always = 1
        OnCellActivate = 2
        OnRowActivate = 3
    End Enum
    Public Enum CellClickAction
        [Default] = 0
        Edit = 1
        RowSelect = 2
        CellSelect = 3
        EditAndSelectText = 4
    End Enum
    Public Enum CellDisplayStyle
        [Default] = 0
        FullEditorDisplay = 1
        FormattedText = 2
        PlainText = 3
    End Enum
    Public Enum ColumnAutoSizeMode
        [Default] = 0
        None = 1
        VisibleRows = 2
        AllRowsInBand = 3
    End Enum
    Public Enum ColumnSizingArea
        [Default] = 0
        HeadersOnly = 1
        EntireColumn = 2
    End Enum
    Public Enum ColumnStyle
        [Default] = 0
        Edit = 1
        CheckBox = 2
        DropDown = 3
        DropDownList = 4
        Button = 5
    End Enum
    Public Enum EmptyRowStyle
        AlignWithDataRows = 0
        ExtendFirstCell = 1
        HideRowSelector = 2
        PrefixWithEmptyCell = 3
    End Enum
    Public Enum FixedHeaderIndicator
        [Default] = 0
        Button = 1
        None = 2
    End Enum
    Public Enum HeaderClickAction
        [Default] = 0
        [Select] = 1
        SortSingle = 2
        SortMulti = 3
    End Enum
    Public Enum Nullable
        Automatic = 0
        Null = 1
        EmptyString = 2
        [Nothing] = 3
        Disallow = 4
    End Enum
    Public Enum RefreshRow
        FireInitializeRow = 0
        RefreshDisplay = 1
        ReloadData = 2
    End Enum
    Public Enum RowConnectorStyle
        [Default] = 0
        None = 1
        Dotted = 2
        Dashed = 3
        Solid = 4
    End Enum
    Public Enum RowSizing
        [Default] = 0
        Fixed = 1
        Free = 2
        Sychronized = 3
        AutoFixed = 4
        AutoFree = 5
    End Enum
    Public Enum ScrollBounds
        ScrollToLastItem = 0
        ScrollToFill = 1
    End Enum
    Public Enum ScrollStyle
        Deferred = 0
        Immediate = 1
    End Enum
    Public Enum SelectType
        [Default] = 0
        None = 1
        [Single] = 2
        Extended = 3
        SingleAutoDrag = 4
        ExtendedAutoDrag = 5
    End Enum
    Public Enum TabNavigation
        NextCell = 0
        NextControl = 1
        NextControlOnLastCell = 2
    End Enum
    Public Enum TipStyle
        [Default] = 0
        Show = 1
        Hide = 2
    End Enum
    Public Enum UltraComboStyle
        DropDown = 0
        DropDownList = 1
    End Enum
    Public Enum ViewStyle
        SingleBand = 0
        MultiBand = 1
    End Enum
    Public Enum ViewStyleBand
        Vertical = 0
        Horizontal = 1
        OutlookGroupBy = 2
    End Enum
    Public Enum UltraGridAction
        AboveCell
        BelowCell
        NextCell
        PrevCell
        NextCellByTab
        PrevCellByTab
        EnterEditMode
        EnterEditModeAndSelectText
        ExitEditMode
        Copy
        Cut
        Paste
        DeleteRows
        SelectCellRange
    End Enum

    ''' <summary>Header of a band or a column.</summary>
    Public Class HeaderBase
        Public Property Caption As String
        Public Property VisiblePosition As Integer
        Public Property Enabled As Boolean = True
        Public Property Fixed As Boolean
        Public ReadOnly Property Appearance As New Appearance
    End Class
    ''' <summary>Header of a column. (Named apart from System.Windows.Forms.ColumnHeader: IMMS's files import both
    ''' namespaces and use that name for list view columns only.)</summary>
    Public Class UltraGridColumnHeader
        Inherits HeaderBase
        Friend Column As UltraGridColumn
        Public Overloads Property Caption As String
            Get
                Return If(MyBase.Caption, Column.Key)
            End Get
            Set(value As String)
                MyBase.Caption = value
                Column.Changed()
            End Set
        End Property
        Public Overloads Property VisiblePosition As Integer
            Get
                Return MyBase.VisiblePosition
            End Get
            Set(value As Integer)
                MyBase.VisiblePosition = value
                Column.Changed()
            End Set
        End Property
    End Class
    Partial Public Class UltraGridColumnHeader
        ''' <summary>Whether the column is selected.</summary>
        Public Property Selected As Boolean
            Get
                Dim g As UltraGrid = Column.Band?.Layout?.Grid
                Return g IsNot Nothing AndAlso g.View.Columns.Contains(Column.Key) AndAlso g.View.Columns(Column.Key).Selected
            End Get
            Set(value As Boolean)
                Dim g As UltraGrid = Column.Band?.Layout?.Grid
                ' Setting this only takes effect while the view's SelectionMode is
                ' ColumnHeaderSelect, and LayoutChanged only ever sets FullRowSelect or
                ' RowHeaderSelect. The real UltraWinGrid column header selects the column when
                ' Selected is set.
                If g IsNot Nothing AndAlso g.View.Columns.Contains(Column.Key) AndAlso g.View.SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect Then g.View.Columns(Column.Key).Selected = value
            End Set
        End Property
        Friend Sub VisiblePositionSilently(pos As Integer)
            MyBase.VisiblePosition = pos
        End Sub
    End Class
    Public Class BandHeader
        Inherits HeaderBase
    End Class

    Public Enum CardStyle
        MergedLabels = 0
        StandardLabels = 1
        VariableHeight = 2
        Compressed = 3
    End Enum
    Public Enum PosChanged
        Moved = 0
        Sized = 1
        Swapped = 2
    End Enum

    ''' <summary>Card view settings; the stand-in shows bands as rows.</summary>
    Public Class CardSettings
        Public Property Style As CardStyle
        Public Property ShowCaption As Boolean
        Public Property LabelWidth As Integer
        Public Property AllowLabelSizing As Boolean
        Public Property Width As Integer
        Public Property AllowSizing As Boolean
        Public Property AutoFit As Boolean
        Public Property CaptionLines As Integer
        Public Property MaxCardAreaCols As Integer
        Public Property MaxCardAreaRows As Integer
        ''' <summary>
        ''' Empty body in this stub, so no card setting is reset. The real CardSettings.Reset
        ''' restores the defaults.
        ''' </summary>
        Public Sub Reset()
        End Sub
    End Class

    ''' <summary>Defaults of the rows, cells and headers of a layout or a band.</summary>
    Public Class UltraGridOverride
        ''' <summary>
        ''' Of this class, LayoutChanged and View_CellFormatting read only AllowUpdate,
        ''' RowSelectors, AllowColSizing, AllowColMoving, AllowColSwapping, CellClickAction,
        ''' SelectTypeRow, SelectTypeCell, RowAppearance and CellAppearance on the layout's
        ''' override. On a band's override they read only AllowUpdate and RowSelectors. Every other
        ''' property is only stored, unlike Infragistics, where each override setting changes how
        ''' the grid draws or behaves.
        ''' </summary>
        Public Property ActiveCellAppearance As New Appearance
        Public Property ActiveRowAppearance As New Appearance
        Public Property AllowAddNew As AllowAddNew
        Public Property AllowColMoving As AllowColMoving
        Public Property AllowColSizing As AllowColSizing
        Public Property AllowColSwapping As AllowColSwapping
        Public Property AllowDelete As DefaultableBoolean
        Public Property AllowMultiCellOperations As AllowMultiCellOperation
        Public Property AllowUpdate As DefaultableBoolean
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property BorderStyleRowSelector As UIElementBorderStyle
        Public Property CardAreaAppearance As New Appearance
        Public Property ActiveCardCaptionAppearance As New Appearance
        Public Property SelectedCardCaptionAppearance As New Appearance
        Public Property CardSpacing As Integer
        Public Property BorderStyleCardArea As UIElementBorderStyle
        Public Property CellAppearance As New Appearance
        Public Property CellClickAction As CellClickAction
        Public Property CellPadding As Integer
        Public Property ColumnAutoSizeMode As ColumnAutoSizeMode
        Public Property ColumnSizingArea As ColumnSizingArea
        Public Property FixedHeaderIndicator As FixedHeaderIndicator
        Public Property GroupByRowAppearance As New Appearance
        Public Property HeaderAppearance As New Appearance
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property RowAlternateAppearance As New Appearance
        Public Property RowAppearance As New Appearance
        Public Property RowSelectorAppearance As New Appearance
        Public Property RowSelectors As DefaultableBoolean
        Public Property RowSelectorWidth As Integer
        Public Property RowSizing As RowSizing
        Public Property RowSpacingAfter As Integer
        Public Property RowSpacingBefore As Integer
        Public Property SelectedRowAppearance As New Appearance
        Public Property SelectTypeCell As SelectType
        Public Property SelectTypeCol As SelectType
        Public Property SelectTypeRow As SelectType
        Public Property TemplateAddRowAppearance As New Appearance
        Public Property TipStyleScroll As TipStyle
    End Class

    ''' <summary>
    ''' Only stored: this stub never shows a group-by box, whatever Hidden says. The real grid shows
    ''' the box above the rows unless it is hidden.
    ''' </summary>
    Public Class GroupByBox
        Public Property Appearance As New Appearance
        Public Property BandLabelAppearance As New Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property Hidden As Boolean
        Public Property PromptAppearance As New Appearance
    End Class

    ''' <summary>
    ''' Only stored: no empty rows are ever drawn below the data rows here, unlike the real grid
    ''' when ShowEmptyRows is set.
    ''' </summary>
    Public Class EmptyRowSettings
        Public Property ShowEmptyRows As Boolean
        Public Property Style As EmptyRowStyle
        Public Property RowAppearance As New Appearance
        Public Property CellAppearance As New Appearance
    End Class

    ''' <summary>The scrolled part of the rows.</summary>
    Public Class RowScrollRegion
        Friend Grid As UltraGrid
        Public Property FirstRow As UltraGridRow
            Get
                If Grid Is Nothing Then Return Nothing
                Return Grid.RowAtView(Grid.View.FirstDisplayedScrollingRowIndex)
            End Get
            Set(value As UltraGridRow)
                Dim i As Integer = Grid.ViewIndexOf(value)
                If i >= 0 Then Grid.View.FirstDisplayedScrollingRowIndex = i
            End Set
        End Property
    End Class
    Public Class ColScrollRegion
        Friend Grid As UltraGrid
        Public Property Position As Integer
            Get
                Return Grid.View.HorizontalScrollingOffset
            End Get
            Set(value As Integer)
                Grid.View.HorizontalScrollingOffset = Math.Max(0, value)
            End Set
        End Property
    End Class

    ''' <summary>A key that performs a grid action.</summary>
    Public Class GridKeyActionMapping
        ''' <summary>
        ''' The state and special-key arguments and clearCurrentMappings are ignored. So a mapping
        ''' here fires on its key code whatever the grid's state and whether Shift, Ctrl or Alt are
        ''' held. The real mapping applies only when those conditions match.
        ''' </summary>
        Public Sub New(keyCode As Keys, actionCode As UltraGridAction, stateDisallowed As Integer, stateRequired As Integer, specialKeysDisallowed As Integer, specialKeysRequired As Integer, Optional clearCurrentMappings As Boolean = False)
            Me.KeyCode = keyCode
            Me.ActionCode = actionCode
        End Sub
        Public Property KeyCode As Keys
        Public Property ActionCode As UltraGridAction
    End Class
    Public Class RowScrollRegionsCollection
        Private ReadOnly _region As New RowScrollRegion
        Friend Sub New(grid As UltraGrid)
            _region.Grid = grid
        End Sub
        ''' <summary>
        ''' The index is ignored and every index gives the same single region. The real grid can
        ''' split its rows into several scroll regions.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Integer) As RowScrollRegion
            Get
                Return _region
            End Get
        End Property
        ''' <summary>
        ''' Fixed at 1 in this stub; the real collection counts the regions the grid actually has.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return 1
            End Get
        End Property
    End Class

    ''' <summary>Columns of a band, by key or position.</summary>
    Public Class ColumnsCollection
        Inherits KeyedItemList(Of UltraGridColumn)
        Implements IEnumerable
        Friend Band As UltraGridBand
        Public Sub New()
            MyBase.New(Function(c As UltraGridColumn) c.Key)
        End Sub
        Default Public Overrides ReadOnly Property Item(key As String) As UltraGridColumn
            Get
                Dim c As UltraGridColumn = Find(key)
                If c Is Nothing Then Throw New ArgumentException("Key not found: " & key, "key")
                Return c
            End Get
        End Property
        Public Function IndexOf(key As String) As Integer
            Return FindIndex(key)
        End Function
        Public Function Add(key As String) As UltraGridColumn
            Return Add(key, key)
        End Function
        Public Function Add(key As String, caption As String) As UltraGridColumn
            Dim c As New UltraGridColumn(key)
            c.Header.Caption = caption
            Add(c)
            Return c
        End Function
        Friend Sub Add(c As UltraGridColumn)
            c.Band = Band
            c.Header.VisiblePosition = If(c.Header.VisiblePosition = 0, List.Count, c.Header.VisiblePosition)
            List.Add(c)
            Band?.Changed()
        End Sub
        Public Sub Remove(key As String)
            List.RemoveAll(Function(c) String.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase))
            Band?.Changed()
        End Sub
        Public Sub ClearUnbound()
            List.RemoveAll(Function(c) c.IsUnbound)
            Band?.Changed()
        End Sub
        Public Sub Clear()
            List.Clear()
            Band?.Changed()
        End Sub
        Friend Sub RemoveBoundNotIn(keys As ICollection(Of String))
            List.RemoveAll(Function(c) Not c.IsUnbound AndAlso Not keys.Contains(c.Key))
        End Sub
        Public Shadows Function GetEnumerator() As ColumnEnumerator
            Return New ColumnEnumerator(List)
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ColumnEnumerator
        Implements IEnumerator
        Private ReadOnly _items As List(Of UltraGridColumn)
        Private _i As Integer = -1
        Friend Sub New(items As List(Of UltraGridColumn))
            _items = New List(Of UltraGridColumn)(items)
        End Sub
        Public ReadOnly Property Current As UltraGridColumn
            Get
                Return _items(_i)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _i += 1
            Return _i < _items.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            _i = -1
        End Sub
    End Class

    ''' <summary>One column: a field of the rows' list objects, or an unbound column added by code.</summary>
    Public Class UltraGridColumn
        Public Sub New(key As String)
            Me.Key = key
            _header.Column = Me
        End Sub
        Friend Descriptor As PropertyDescriptor
        Friend ReadOnly Property IsUnbound As Boolean
            Get
                Return Descriptor Is Nothing
            End Get
        End Property
        Public Property Key As String
        Public Property Band As UltraGridBand
        Private ReadOnly _header As New UltraGridColumnHeader
        Public ReadOnly Property Header As UltraGridColumnHeader
            Get
                Return _header
            End Get
        End Property
        Private _hidden As Boolean
        Public Property Hidden As Boolean
            Get
                Return _hidden
            End Get
            Set(value As Boolean)
                _hidden = value
                Changed()
            End Set
        End Property
        Private _width As Integer = 100
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = Math.Max(value, 2)
                Changed()
            End Set
        End Property
        Friend Sub WidthSilently(w As Integer)
            _width = w
        End Sub
        Public Property MinWidth As Integer
        Public Property MaxWidth As Integer
        Public Property LockedWidth As Boolean
        Public Property Format As String
        Public Property CellAppearance As New Appearance
        ''' <summary>
        ''' Only CheckBox, or a Boolean DataType, changes the drawn column (to a
        ''' DataGridViewCheckBoxColumn). DropDown, DropDownList and Button columns are drawn as
        ''' plain text boxes, unlike Infragistics, which shows a drop-down or button editor for
        ''' them.
        ''' </summary>
        Public Property Style As ColumnStyle
        Public Property CellActivation As Activation
        Public Property ButtonDisplayStyle As ButtonDisplayStyle
        Public Property ValueList As Object
        ''' <summary>
        ''' MaxValue, MinValue and PromptChar are only stored; no entered value is checked against
        ''' them here, unlike the real column.
        ''' </summary>
        Public Property MaxValue As Object
        Public Property MinValue As Object
        Public Property PromptChar As Char
        ''' <summary>
        ''' Not consulted. UltraGridCell.Value turns Nothing, and an empty string in a non-String
        ''' column, into DBNull whatever this says. The real grid uses Nullable to choose what an
        ''' emptied cell stores.
        ''' </summary>
        Public Property Nullable As Nullable
        Public Property CellDisplayStyle As CellDisplayStyle
        Public Property DataType As Type = GetType(Object)
        Public Property Tag As Object
        Public ReadOnly Property Layout As UltraGridLayout
            Get
                Return Band?.Layout
            End Get
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return If(Band Is Nothing, -1, Band.Columns.IndexOf(Key))
            End Get
        End Property
        Friend Sub Changed()
            Band?.Changed()
        End Sub
        Public Overrides Function ToString() As String
            Return Key
        End Function
    End Class

    Public Class BandsCollection
        Implements IEnumerable
        Private ReadOnly _list As New List(Of UltraGridBand)
        Friend Layout As UltraGridLayout
        Default Public ReadOnly Property Item(index As Integer) As UltraGridBand
            Get
                ' Reading an index past the end adds empty bands until it exists, so Bands(0)
                ' works on a new layout. The real collection throws on an index that is out of
                ' range.
                While _list.Count <= index
                    Add(New UltraGridBand("", _list.Count - 1))
                End While
                Return _list(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(key As String) As UltraGridBand
            Get
                Return _list.Find(Function(b) b.Key = key)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property
        Public Sub Add(band As UltraGridBand)
            band.Layout = Layout
            _list.Add(band)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A level of the grid's rows; IMMS shows one band.</summary>
    Public Class UltraGridBand
        ''' <summary>
        ''' parentIndex is ignored, so no band here has a parent band.
        ''' </summary>
        Public Sub New(key As String, parentIndex As Integer)
            Me.Key = key
            _columns.Band = Me
        End Sub
        Public Property Key As String
        Friend Layout As UltraGridLayout
        Private ReadOnly _columns As New ColumnsCollection
        Public ReadOnly Property Columns As ColumnsCollection
            Get
                Return _columns
            End Get
        End Property
        Public ReadOnly Property Override As New UltraGridOverride
        Public ReadOnly Property Header As New BandHeader
        Public Property HeaderVisible As Boolean
        Public Property ColHeadersVisible As Boolean = True
        Public Property Hidden As Boolean
        Public Property CardView As Boolean
        Public ReadOnly Property CardSettings As New CardSettings
        ''' <summary>
        ''' Always 0 here; the real band returns its own position in the layout's bands.
        ''' </summary>
        Public ReadOnly Property Index As Integer
            Get
                Return 0
            End Get
        End Property
        Friend Sub Changed()
            Layout?.Grid?.LayoutChanged()
        End Sub
    End Class

    ''' <summary>The grid's display settings.</summary>
    Public Class UltraGridLayout
        Friend Grid As UltraGrid
        Private ReadOnly _bands As New BandsCollection
        Friend Sub New(grid As UltraGrid)
            Me.Grid = grid
            _bands.Layout = Me
            RowScrollRegions = New RowScrollRegionsCollection(grid)
        End Sub
        Public ReadOnly Property Bands As BandsCollection
            Get
                Return _bands
            End Get
        End Property
        ''' <summary>The designer hands the bands it saved to this one.</summary>
        Public ReadOnly Property BandsSerializer As BandsCollection
            Get
                Return _bands
            End Get
        End Property
        Public Property Appearance As New Appearance
        Public Property AutoFitStyle As AutoFitStyle
        Public Property BorderStyle As UIElementBorderStyle
        Public Property CaptionAppearance As New Appearance
        Public Property CaptionVisible As DefaultableBoolean
        Public ReadOnly Property EmptyRowSettings As New EmptyRowSettings
        Public ReadOnly Property GroupByBox As New GroupByBox
        Public Property InterBandSpacing As Integer
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public ReadOnly Property Override As New UltraGridOverride
        Public Property RowConnectorColor As Color
        Public Property RowConnectorStyle As RowConnectorStyle
        Public ReadOnly Property RowScrollRegions As RowScrollRegionsCollection
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public Property TabNavigation As TabNavigation
        Public Property UseFixedHeaders As Boolean
        Public Property ViewStyle As ViewStyle
        Public Property ViewStyleBand As ViewStyleBand
    End Class

    ''' <summary>One cell of a row.</summary>
    Public Class UltraGridCell
        Friend Sub New(row As UltraGridRow, column As UltraGridColumn)
            Me.Row = row
            Me.Column = column
        End Sub
        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property Column As UltraGridColumn
        Public ReadOnly Property Band As UltraGridBand
            Get
                Return Column.Band
            End Get
        End Property
        Private _value As Object
        Public Property Appearance As New Appearance
        ''' <summary>
        ''' Only stored. FormatValue and View_CellValuePushed use the column's ValueList only. In
        ''' the real grid a cell's own ValueList takes the place of the column's for that cell.
        ''' </summary>
        Public Property ValueList As Object
        Public Property Tag As Object
        Public Property Value As Object
            Get
                If Column.Descriptor IsNot Nothing AndAlso Row.ListObject IsNot Nothing Then
                    Try
                        Return Column.Descriptor.GetValue(Row.ListObject)
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If
                Return _value
            End Get
            Set(value As Object)
                If Column.Descriptor IsNot Nothing AndAlso Row.ListObject IsNot Nothing AndAlso Not Column.Descriptor.IsReadOnly Then
                    Column.Descriptor.SetValue(Row.ListObject, If(value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "" AndAlso Column.DataType IsNot GetType(String)), DBNull.Value, value))
                Else
                    _value = value
                End If
                Row.Grid?.RefreshRow(Row)
            End Set
        End Property
        ''' <summary>The value as the cell shows it (the column's format and value list applied).</summary>
        Public ReadOnly Property Text As String
            Get
                Dim g As UltraGrid = Row.Grid
                If g IsNot Nothing AndAlso g.View.IsCurrentCellInEditMode AndAlso g.ActiveCell Is Me AndAlso g.View.EditingControl IsNot Nothing Then
                    Return g.View.EditingControl.Text
                End If
                Return FormatValue(Value, Column)
            End Get
        End Property
        Public ReadOnly Property SelText As String
            Get
                Dim tb As TextBox = TryCast(Row.Grid?.View.EditingControl, TextBox)
                Return If(tb Is Nothing, "", tb.SelectedText)
            End Get
        End Property
        Public ReadOnly Property IsInEditMode As Boolean
            Get
                Return Row.Grid IsNot Nothing AndAlso Row.Grid.ActiveCell Is Me AndAlso Row.Grid.View.IsCurrentCellInEditMode
            End Get
        End Property
        Public Property Selected As Boolean
            Get
                Dim dc As DataGridViewCell = Row.Grid?.ViewCell(Me)
                Return dc IsNot Nothing AndAlso dc.Selected
            End Get
            Set(value As Boolean)
                Dim dc As DataGridViewCell = Row.Grid?.ViewCell(Me)
                If dc IsNot Nothing Then dc.Selected = value
            End Set
        End Property
        Public Sub Activate()
            If Row.Grid IsNot Nothing Then Row.Grid.ActiveCell = Me
        End Sub
        Public Property Activated As Boolean
            Get
                Return Row.Grid IsNot Nothing AndAlso Row.Grid.ActiveCell Is Me
            End Get
            Set(value As Boolean)
                If value Then Activate()
            End Set
        End Property
        Public Function GetUIElement() As UIElement
            Return GetUIElement(True)
        End Function
        Public Function GetUIElement(verifyElements As Boolean) As UIElement
            Dim g As UltraGrid = Row.Grid
            Dim dc As DataGridViewCell = g?.ViewCell(Me)
            If dc Is Nothing Then Return Nothing
            Return New UIElement(Nothing, g.View.GetCellDisplayRectangle(dc.ColumnIndex, dc.RowIndex, False), Me)
        End Function
        Friend Shared Function FormatValue(v As Object, col As UltraGridColumn) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            Dim vl As ValueList = TryCast(col.ValueList, ValueList)
            If vl IsNot Nothing Then
                For Each it As ValueListItem In vl.ValueListItems
                    If Object.Equals(it.DataValue, v) OrElse (it.DataValue IsNot Nothing AndAlso it.DataValue.ToString() = v.ToString()) Then Return it.DisplayText
                Next
            End If
            If Not String.IsNullOrEmpty(col.Format) AndAlso TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(col.Format, Nothing)
            Return v.ToString()
        End Function
    End Class

    Public Class CellsCollection
        Implements IEnumerable
        Private ReadOnly _row As UltraGridRow
        Private ReadOnly _cells As New Dictionary(Of UltraGridColumn, UltraGridCell)
        Friend Sub New(row As UltraGridRow)
            _row = row
        End Sub
        Default Public ReadOnly Property Item(key As String) As UltraGridCell
            Get
                Return GetCell(_row.Band.Columns(key))
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As UltraGridCell
            Get
                Return GetCell(_row.Band.Columns(index))
            End Get
        End Property
        Default Public ReadOnly Property Item(column As UltraGridColumn) As UltraGridCell
            Get
                Return GetCell(column)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _row.Band.Columns.Count
            End Get
        End Property
        Friend Function GetCell(col As UltraGridColumn) As UltraGridCell
            Dim c As UltraGridCell = Nothing
            If Not _cells.TryGetValue(col, c) Then
                c = New UltraGridCell(_row, col)
                _cells(col) = c
            End If
            Return c
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim l As New List(Of UltraGridCell)
            For i As Integer = 0 To Count - 1
                l.Add(Item(i))
            Next
            Return l.GetEnumerator()
        End Function
    End Class

    ''' <summary>One row: a list object of the DataSource, or a row added by code.</summary>
    Public Class UltraGridRow
        Friend Sub New(grid As UltraGrid, band As UltraGridBand, listObject As Object, index As Integer)
            Me.Grid = grid
            Me.Band = band
            Me.ListObject = listObject
            _index = index
            Cells = New CellsCollection(Me)
        End Sub
        Friend Grid As UltraGrid
        Private _index As Integer
        Public ReadOnly Property Band As UltraGridBand
        Public ReadOnly Property ListObject As Object
        Public ReadOnly Property Cells As CellsCollection
        Public Property Appearance As New Appearance
        Public Property Tag As Object
        Public ReadOnly Property Index As Integer
            Get
                Return _index
            End Get
        End Property
        ''' <summary>The row's place among the grid's shown rows, also while the grid binds (InitializeRow).</summary>
        Public ReadOnly Property VisibleIndex As Integer
            Get
                Return If(Grid Is Nothing, -1, Grid.Rows.List.Where(Function(r) Not r.Hidden).ToList().IndexOf(Me))
            End Get
        End Property
        Private _hidden As Boolean
        Public Property Hidden As Boolean
            Get
                Return _hidden
            End Get
            Set(value As Boolean)
                If _hidden = value Then Return
                _hidden = value
                Grid?.RowsChanged()
            End Set
        End Property
        ''' <summary>The row's index in the drawn view, -1 while it has none.</summary>
        Private ReadOnly Property ViewIndex As Integer
            Get
                Return If(Grid Is Nothing, -1, Grid.ViewIndexOf(Me))
            End Get
        End Property
        Friend ExplicitHeight As Integer
        Public Property Height As Integer
            Get
                Dim i As Integer = ViewIndex
                Return If(i >= 0, Grid.View.Rows(i).Height, ExplicitHeight)
            End Get
            Set(value As Integer)
                ExplicitHeight = value
                Dim i As Integer = ViewIndex
                If i >= 0 AndAlso value > 2 Then Grid.View.Rows(i).Height = value
            End Set
        End Property
        Public Property Selected As Boolean
            Get
                Dim i As Integer = ViewIndex
                Return i >= 0 AndAlso Grid.View.Rows(i).Selected
            End Get
            Set(value As Boolean)
                Dim i As Integer = ViewIndex
                If i >= 0 Then Grid.View.Rows(i).Selected = value
            End Set
        End Property
        Public Sub Activate()
            If Grid IsNot Nothing Then Grid.ActiveRow = Me
        End Sub
        Public Sub Refresh()
            Grid?.RefreshRow(Me)
        End Sub
        ''' <summary>
        ''' The action is ignored and the row is only repainted. With the real grid,
        ''' FireInitializeRow raises InitializeRow for the row and ReloadData reads its values
        ''' again.
        ''' </summary>
        Public Sub Refresh(action As RefreshRow)
            Grid?.RefreshRow(Me)
        End Sub
        Public Function Update() As Boolean
            Dim drv As DataRowView = TryCast(ListObject, DataRowView)
            If drv IsNot Nothing Then drv.EndEdit()
            Return True
        End Function
        Public Function Delete() As Boolean
            Return Delete(False)
        End Function
        ''' <summary>
        ''' displayPrompt is ignored: no confirmation is ever shown and the row goes at once. The
        ''' real method asks the user first when it is True.
        ''' </summary>
        Public Function Delete(displayPrompt As Boolean) As Boolean
            Return Grid IsNot Nothing AndAlso Grid.DeleteRow(Me)
        End Function
    End Class

    Public Class RowsCollection
        Inherits ItemList(Of UltraGridRow)
        Friend Grid As UltraGrid
        Public Function IndexOf(row As UltraGridRow) As Integer
            Return List.IndexOf(row)
        End Function
        ''' <summary>Re-reads the rows from the DataSource.</summary>
        Public Sub Refresh(action As RefreshRow)
            If action = RefreshRow.ReloadData Then Grid.DataBind() Else Grid.RowsChanged()
        End Sub
        ''' <summary>
        ''' fireInitializeRow is ignored. A ReloadData refresh raises InitializeRow for every row
        ''' through DataBind anyway, and any other action raises none.
        ''' </summary>
        Public Sub Refresh(action As RefreshRow, fireInitializeRow As Boolean)
            Refresh(action)
        End Sub
    End Class

    Public Class SelectedRowsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraGridRow)
    End Class
    Public Class SelectedCellsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraGridCell)
    End Class
    Public Class SelectedColsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraGridColumnHeader)
    End Class
    ''' <summary>The grid's selected rows, cells and columns.</summary>
    Public Class Selected
        Public ReadOnly Property Rows As New SelectedRowsCollection
        Public ReadOnly Property Cells As New SelectedCellsCollection
        Public ReadOnly Property Columns As New SelectedColsCollection
    End Class

    ' ---- event arguments ----
    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
        Public Sub New(layout As UltraGridLayout)
            Me.Layout = layout
        End Sub
        Public ReadOnly Property Layout As UltraGridLayout
    End Class
    Public Class InitializeRowEventArgs
        Inherits EventArgs
        Public Sub New(row As UltraGridRow)
            Me.Row = row
        End Sub
        Public ReadOnly Property Row As UltraGridRow
    End Class
    Public Class RowEventArgs
        Inherits EventArgs
        Public Sub New(row As UltraGridRow)
            Me.Row = row
        End Sub
        Public ReadOnly Property Row As UltraGridRow
    End Class
    Public Class CellEventArgs
        Inherits EventArgs
        Public Sub New(cell As UltraGridCell)
            Me.Cell = cell
        End Sub
        Public ReadOnly Property Cell As UltraGridCell
    End Class
    Public Class CancelableCellEventArgs
        Inherits CancelEventArgs
        Public Sub New(cell As UltraGridCell)
            Me.Cell = cell
        End Sub
        Public ReadOnly Property Cell As UltraGridCell
    End Class
    Public Class BeforeCellUpdateEventArgs
        Inherits CancelEventArgs
        Public Sub New(cell As UltraGridCell, newValue As Object)
            Me.Cell = cell
            Me.NewValue = newValue
        End Sub
        Public ReadOnly Property Cell As UltraGridCell
        Public ReadOnly Property NewValue As Object
    End Class
    Public Class BeforeExitEditModeEventArgs
        Inherits CancelEventArgs
    End Class
    Public Class CellDataErrorEventArgs
        Inherits EventArgs
        Public Property RaiseErrorEvent As Boolean = True
        Public Property RestoreOriginalValue As Boolean = True
    End Class
    Public Class AfterSelectChangeEventArgs
        Inherits EventArgs
        Public Sub New(type As Type)
            Me.Type = type
        End Sub
        Public ReadOnly Property Type As Type
    End Class
    Public Class AfterColPosChangedEventArgs
        Inherits EventArgs
        Public Sub New(posChanged As PosChanged)
            Me.PosChanged = posChanged
        End Sub
        Public ReadOnly Property PosChanged As PosChanged
    End Class
    Public Class RowScrollRegionEventArgs
        Inherits EventArgs
        Public Sub New(region As RowScrollRegion)
            RowScrollRegion = region
        End Sub
        Public ReadOnly Property RowScrollRegion As RowScrollRegion
    End Class
    Public Class ColScrollRegionEventArgs
        Inherits EventArgs
        Public Sub New(region As ColScrollRegion)
            ColScrollRegion = region
        End Sub
        Public ReadOnly Property ColScrollRegion As ColScrollRegion
    End Class
    Public Class BeforeRowRegionScrollEventArgs
        Inherits CancelEventArgs

    End Class
    Public Class BeforeColRegionScrollEventArgs
        Inherits CancelEventArgs

    End Class

    ''' <summary>The grid: shows the rows and columns of its DataSource in a DataGridView.</summary>
    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly View As New DataGridView
        Private ReadOnly _layout As UltraGridLayout
        Private ReadOnly _rows As New RowsCollection
        Private ReadOnly _visible As New List(Of UltraGridRow)
        Private _dataSource As Object
        Private _binding As Boolean
        Private _list As IList

        Public Event InitializeLayout As EventHandler(Of InitializeLayoutEventArgs)
        Public Event InitializeRow As EventHandler(Of InitializeRowEventArgs)
        Public Event AfterCellActivate As EventHandler
        Public Event AfterRowActivate As EventHandler
        ''' <summary>
        ''' BeforeCellActivate, BeforeCellDeactivate and BeforeRowDeactivate are declared but never
        ''' raised in this stub, so handlers can't cancel a change of active cell or row. The real
        ''' grid raises them before the change happens.
        ''' </summary>
        Public Event BeforeCellActivate As EventHandler(Of CancelableCellEventArgs)
        Public Event BeforeCellDeactivate As CancelEventHandler
        Public Event BeforeRowDeactivate As CancelEventHandler
        Public Event BeforeEnterEditMode As CancelEventHandler
        Public Event AfterEnterEditMode As EventHandler
        Public Event BeforeExitEditMode As EventHandler(Of BeforeExitEditModeEventArgs)
        Public Event AfterExitEditMode As EventHandler
        Public Event BeforeCellUpdate As EventHandler(Of BeforeCellUpdateEventArgs)
        Public Event AfterCellUpdate As EventHandler(Of CellEventArgs)
        Public Event CellChange As EventHandler(Of CellEventArgs)
        Public Event CellDataError As EventHandler(Of CellDataErrorEventArgs)
        Public Event AfterRowUpdate As EventHandler(Of RowEventArgs)
        Public Event AfterSelectChange As EventHandler(Of AfterSelectChangeEventArgs)
        Public Event AfterColPosChanged As EventHandler(Of AfterColPosChangedEventArgs)
        Public Event BeforeRowRegionScroll As EventHandler(Of BeforeRowRegionScrollEventArgs)
        Public Event AfterRowRegionScroll As EventHandler(Of RowScrollRegionEventArgs)
        Public Event BeforeColRegionScroll As EventHandler(Of BeforeColRegionScrollEventArgs)
        Public Event AfterColRegionScroll As EventHandler(Of ColScrollRegionEventArgs)

        Public Sub New()
            _layout = New UltraGridLayout(Me)
            _rows.Grid = Me
            With View
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .AutoGenerateColumns = False
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersWidth = 24
                .BackgroundColor = SystemColors.Window
            End With
            Controls.Add(View)
            AddHandler View.CellValueNeeded, AddressOf View_CellValueNeeded
            AddHandler View.CellValuePushed, AddressOf View_CellValuePushed
            AddHandler View.CellFormatting, AddressOf View_CellFormatting
            AddHandler View.CurrentCellChanged, AddressOf View_CurrentCellChanged
            ' The type passed is always UltraGridRow, even when cells change. The real grid passes
            ' the type of the items whose selection changed.
            AddHandler View.SelectionChanged, Sub(s, e) RaiseEvent AfterSelectChange(Me, New AfterSelectChangeEventArgs(GetType(UltraGridRow)))
            AddHandler View.CellBeginEdit, AddressOf View_CellBeginEdit
            AddHandler View.CellEndEdit, Sub(s, e) RaiseEvent AfterExitEditMode(Me, EventArgs.Empty)
            AddHandler View.CellValidating, AddressOf View_CellValidating
            AddHandler View.CurrentCellDirtyStateChanged, Sub(s, e) If View.IsCurrentCellDirty AndAlso ActiveCell IsNot Nothing Then RaiseEvent CellChange(Me, New CellEventArgs(ActiveCell))
            ' Mono's text editor never marks the cell dirty: CellChange comes with each change of the editor's text, as the grid raises it.
            AddHandler View.EditingControlShowing, Sub(s, e)
                                                       RemoveHandler e.Control.TextChanged, AddressOf Editor_TextChanged
                                                       AddHandler e.Control.TextChanged, AddressOf Editor_TextChanged
                                                   End Sub
            ' RowValidated fires whenever the current row is left, edited or not. So
            ' AfterRowUpdate comes on every row change here, while the real grid raises it only
            ' after a changed row is committed.
            AddHandler View.RowValidated, Sub(s, e) If RowAtView(e.RowIndex) IsNot Nothing Then RaiseEvent AfterRowUpdate(Me, New RowEventArgs(RowAtView(e.RowIndex)))
            ' RaiseErrorEvent and RestoreOriginalValue set by handlers are not read afterwards;
            ' the DataGridView's own handling of the failed value stands. The real grid uses both
            ' flags to decide what happens next.
            AddHandler View.DataError, Sub(s, e)
                                           Dim a As New CellDataErrorEventArgs
                                           RaiseEvent CellDataError(Me, a)
                                           e.ThrowException = False
                                       End Sub
            AddHandler View.ColumnDisplayIndexChanged, AddressOf View_ColumnDisplayIndexChanged
            AddHandler View.ColumnWidthChanged, Sub(s, e)
                                                    Dim c As UltraGridColumn = TryCast(e.Column.Tag, UltraGridColumn)
                                                    If c Is Nothing OrElse _binding Then Return
                                                    c.WidthSilently(e.Column.Width)
                                                    RaiseEvent AfterColPosChanged(Me, New AfterColPosChangedEventArgs(PosChanged.Sized))
                                                End Sub
            AddHandler View.Scroll, AddressOf View_Scroll
            AddHandler View.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler View.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler View.MouseMove, Sub(s, e) OnMouseMove(e)
            AddHandler View.Click, Sub(s, e) OnClick(e)
            AddHandler View.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler View.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler View.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler View.KeyPress, Sub(s, e) OnKeyPress(e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            LayoutChanged()
        End Sub

        Public ReadOnly Property DisplayLayout As UltraGridLayout
            Get
                Return _layout
            End Get
        End Property
        Public ReadOnly Property Rows As RowsCollection
            Get
                Return _rows
            End Get
        End Property
        Public Property ImageList As ImageList
        Public ReadOnly Property ActiveRowScrollRegion As RowScrollRegion
            Get
                Return _layout.RowScrollRegions(0)
            End Get
        End Property
        Public ReadOnly Property ActiveColScrollRegion As ColScrollRegion
            Get
                Return New ColScrollRegion With {.Grid = Me}
            End Get
        End Property
        ''' <summary>
        ''' Starts empty, so no key does anything through this list until code adds mappings. The
        ''' real grid comes with standard mappings for arrow, Tab, F2 and similar keys.
        ''' </summary>
        Public ReadOnly Property KeyActionMappings As New List(Of GridKeyActionMapping)
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            For Each m As GridKeyActionMapping In KeyActionMappings
                ' Only the first mapping whose key code matches and whose action PerformAction
                ' accepts is used, with no check of modifier keys.
                If m.KeyCode = e.KeyCode AndAlso PerformAction(m.ActionCode) Then e.Handled = True : Exit For
            Next
        End Sub

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                DataBind()
            End Set
        End Property

        ''' <summary>Reads the columns and rows of the DataSource anew and raises InitializeLayout and InitializeRow.</summary>
        Public Sub DataBind()
            Dim band As UltraGridBand = _layout.Bands(0)
            _binding = True
            Try
                _list = Nothing
                _rows.List.Clear()
                If _dataSource IsNot Nothing Then
                    Dim src As Object = BindingHelper.GetList(_dataSource, Nothing)
                    _list = TryCast(src, IList)
                    If _list Is Nothing AndAlso TypeOf src Is IEnumerable Then
                        _list = New ArrayList()
                        For Each o As Object In DirectCast(src, IEnumerable)
                            _list.Add(o)
                        Next
                    End If
                    Dim props As PropertyDescriptorCollection = BindingHelper.ItemProperties(If(CObj(_list), src))
                    Dim keys As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                    For Each pd As PropertyDescriptor In props
                        ' List-typed properties are skipped, so child lists never appear. The real
                        ' grid turns such properties into child bands and shows the rows
                        ' hierarchically.
                        If GetType(IList).IsAssignableFrom(pd.PropertyType) Then Continue For
                        keys.Add(pd.Name)
                        Dim col As UltraGridColumn
                        If band.Columns.Exists(pd.Name) Then
                            col = band.Columns(pd.Name)
                        Else
                            col = New UltraGridColumn(pd.Name)
                            band.Columns.Add(col)
                        End If
                        col.Descriptor = pd
                        col.DataType = pd.PropertyType
                        If col.DataType Is GetType(Boolean) AndAlso col.Style = ColumnStyle.Default Then col.Style = ColumnStyle.CheckBox
                    Next
                    band.Columns.RemoveBoundNotIn(keys)
                    If _list IsNot Nothing Then
                        For i As Integer = 0 To _list.Count - 1
                            _rows.List.Add(New UltraGridRow(Me, band, _list(i), i))
                        Next
                    End If
                End If
                If _dataSource IsNot Nothing Then RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs(_layout))
                For Each r As UltraGridRow In _rows.List.ToArray()
                    RaiseEvent InitializeRow(Me, New InitializeRowEventArgs(r))
                Next
            Finally
                _binding = False
            End Try
            LayoutChanged()
        End Sub

        ''' <summary>Rebuilds the DataGridView's columns from band 0.</summary>
        Friend Sub LayoutChanged()
            If _binding Then Return
            _binding = True
            Try
                Dim band As UltraGridBand = _layout.Bands(0)
                Dim ov As UltraGridOverride = _layout.Override
                View.SuspendLayout()
                View.RowCount = 0
                View.Columns.Clear()
                Dim cols As New List(Of UltraGridColumn)
                For i As Integer = 0 To band.Columns.Count - 1
                    cols.Add(band.Columns(i))
                Next
                cols = cols.OrderBy(Function(c) c.Header.VisiblePosition).ToList()
                For Each c As UltraGridColumn In cols
                    Dim dc As DataGridViewColumn
                    If c.Style = ColumnStyle.CheckBox OrElse c.DataType Is GetType(Boolean) Then
                        dc = New DataGridViewCheckBoxColumn()
                    Else
                        dc = New DataGridViewTextBoxColumn()
                    End If
                    dc.Name = c.Key
                    dc.HeaderText = c.Header.Caption
                    dc.Width = c.Width
                    dc.Visible = Not c.Hidden
                    dc.Tag = c
                    ' Every column is made NotSortable, so HeaderClickAction SortSingle or
                    ' SortMulti has no effect. The real grid sorts when a header is clicked with
                    ' those settings.
                    dc.SortMode = DataGridViewColumnSortMode.NotSortable
                    dc.ReadOnly = c.CellActivation <> Activation.AllowEdit OrElse (c.Descriptor IsNot Nothing AndAlso c.Descriptor.IsReadOnly)
                    View.Columns.Add(dc)
                Next
                If _layout.AutoFitStyle = AutoFitStyle.ResizeAllColumns Then
                    View.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                ElseIf _layout.AutoFitStyle = AutoFitStyle.ExtendLastColumn AndAlso ShownColumns().Count > 0 Then
                    View.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    ShownColumns().Last().AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Else
                    View.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                End If
                Dim editable As Boolean = ov.AllowUpdate <> DefaultableBoolean.False AndAlso band.Override.AllowUpdate <> DefaultableBoolean.False
                View.ReadOnly = Not editable
                View.RowHeadersVisible = ov.RowSelectors <> DefaultableBoolean.False AndAlso band.Override.RowSelectors <> DefaultableBoolean.False
                View.ColumnHeadersVisible = band.ColHeadersVisible
                View.AllowUserToResizeColumns = ov.AllowColSizing <> AllowColSizing.None
                View.AllowUserToOrderColumns = ov.AllowColMoving = AllowColMoving.WithinBand OrElse ov.AllowColSwapping = AllowColSwapping.WithinBand
                View.SelectionMode = If(ov.CellClickAction = CellClickAction.RowSelect, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.RowHeaderSelect)
                View.MultiSelect = ov.SelectTypeRow <> SelectType.Single AndAlso ov.SelectTypeRow <> SelectType.SingleAutoDrag AndAlso ov.SelectTypeCell <> SelectType.Single
                If Not _layout.Appearance.BackColor.IsEmpty Then View.BackgroundColor = _layout.Appearance.BackColor
                View.EditMode = If(ov.CellClickAction = CellClickAction.Edit OrElse ov.CellClickAction = CellClickAction.EditAndSelectText, DataGridViewEditMode.EditOnEnter, DataGridViewEditMode.EditOnKeystrokeOrF2)
            Finally
                _binding = False
            End Try
            RowsChanged()
            View.ResumeLayout()
        End Sub

        ''' <summary>Shows the rows that are not hidden.</summary>
        Friend Sub RowsChanged()
            If _binding Then Return
            Dim active As UltraGridRow = ActiveRow
            Dim activeCol As Integer = If(View.CurrentCell Is Nothing, -1, View.CurrentCell.ColumnIndex)
            _binding = True
            Try
                _visible.Clear()
                For Each r As UltraGridRow In _rows.List
                    If Not r.Hidden Then _visible.Add(r)
                Next
                View.RowCount = 0
                If View.Columns.Count > 0 Then View.RowCount = _visible.Count
                View.ClearSelection()
                For i As Integer = 0 To Math.Min(_visible.Count, View.RowCount) - 1
                    If _visible(i).ExplicitHeight > 2 Then View.Rows(i).Height = _visible(i).ExplicitHeight
                Next
                ' The active row stays active; after a new bind no row is active.
                Dim ai As Integer = _visible.IndexOf(active)
                If ai >= 0 AndAlso activeCol >= 0 AndAlso activeCol < View.Columns.Count AndAlso View.Columns(activeCol).Visible Then
                    View.CurrentCell = View.Rows(ai).Cells(activeCol)
                Else
                    View.CurrentCell = Nothing
                End If
            Finally
                _binding = False
            End Try
            View.Invalidate()
        End Sub

        Friend Sub RefreshRow(row As UltraGridRow)
            Dim i As Integer = ViewIndexOf(row)
            If i >= 0 Then View.InvalidateRow(i)
        End Sub

        ''' <summary>The shown columns in display order (Mono's GetFirstColumn and kin miss them).</summary>
        Private Function ShownColumns() As List(Of DataGridViewColumn)
            Return View.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
        End Function

        Friend Function RowAtView(index As Integer) As UltraGridRow
            If index < 0 OrElse index >= _visible.Count Then Return Nothing
            Return _visible(index)
        End Function
        Friend Function ViewIndexOf(row As UltraGridRow) As Integer
            Return _visible.IndexOf(row)
        End Function
        Friend Function ViewCell(cell As UltraGridCell) As DataGridViewCell
            Dim i As Integer = ViewIndexOf(cell.Row)
            If i < 0 OrElse Not View.Columns.Contains(cell.Column.Key) Then Return Nothing
            Return View.Rows(i).Cells(cell.Column.Key)
        End Function
        Private Function CellAt(rowIndex As Integer, colIndex As Integer) As UltraGridCell
            Dim r As UltraGridRow = RowAtView(rowIndex)
            If r Is Nothing OrElse colIndex < 0 Then Return Nothing
            Return r.Cells(DirectCast(View.Columns(colIndex).Tag, UltraGridColumn))
        End Function

        Friend Function DeleteRow(row As UltraGridRow) As Boolean
            Dim drv As DataRowView = TryCast(row.ListObject, DataRowView)
            If drv IsNot Nothing Then
                drv.Delete()
            ElseIf _list IsNot Nothing AndAlso Not _list.IsFixedSize Then
                _list.Remove(row.ListObject)
            End If
            _rows.List.Remove(row)
            RowsChanged()
            Return True
        End Function

        Public Property ActiveRow As UltraGridRow
            Get
                Dim c As DataGridViewCell = View.CurrentCell
                Return If(c Is Nothing, Nothing, RowAtView(c.RowIndex))
            End Get
            Set(value As UltraGridRow)
                Dim i As Integer = ViewIndexOf(value)
                If i < 0 Then
                    View.CurrentCell = Nothing
                    Return
                End If
                Dim cols As List(Of DataGridViewColumn) = ShownColumns()
                If cols.Count > 0 Then View.CurrentCell = View.Rows(i).Cells(cols(0).Index)
            End Set
        End Property
        Public Property ActiveCell As UltraGridCell
            Get
                Dim c As DataGridViewCell = View.CurrentCell
                If c Is Nothing Then Return Nothing
                Return CellAt(c.RowIndex, c.ColumnIndex)
            End Get
            Set(value As UltraGridCell)
                If value Is Nothing Then
                    View.CurrentCell = Nothing
                Else
                    Dim dc As DataGridViewCell = ViewCell(value)
                    If dc IsNot Nothing Then View.CurrentCell = dc
                End If
            End Set
        End Property

        ''' <summary>The rows, cells and columns selected now.</summary>
        Public ReadOnly Property Selected As Selected
            Get
                ' A new snapshot is built from the view on each read: adding to or removing from
                ' these collections selects nothing. In the real grid, Selected holds live
                ' collections that change the selection.
                Dim s As New Selected
                For Each r As DataGridViewRow In View.SelectedRows
                    Dim ur As UltraGridRow = RowAtView(r.Index)
                    If ur IsNot Nothing Then s.Rows.Insert(0, ur)
                Next
                If View.SelectionMode <> DataGridViewSelectionMode.FullRowSelect Then
                    For Each c As DataGridViewCell In View.SelectedCells
                        Dim uc As UltraGridCell = CellAt(c.RowIndex, c.ColumnIndex)
                        If uc IsNot Nothing Then s.Cells.Insert(0, uc)
                    Next
                End If
                For Each c As DataGridViewColumn In View.SelectedColumns
                    s.Columns.Add(DirectCast(c.Tag, UltraGridColumn).Header)
                Next
                Return s
            End Get
        End Property

        Public Function PerformAction(action As UltraGridAction) As Boolean
            Return PerformAction(action, False, False)
        End Function
        ''' <summary>
        ''' shift and control are ignored. The real grid uses them to extend or toggle the selection
        ''' while it moves.
        ''' </summary>
        Public Function PerformAction(action As UltraGridAction, shift As Boolean, control As Boolean) As Boolean
            Dim cur As DataGridViewCell = View.CurrentCell
            Select Case action
                Case UltraGridAction.EnterEditMode : Return View.BeginEdit(False)
                Case UltraGridAction.EnterEditModeAndSelectText : Return View.BeginEdit(True)
                Case UltraGridAction.ExitEditMode : Return View.EndEdit()
                Case UltraGridAction.AboveCell, UltraGridAction.BelowCell
                    If cur Is Nothing Then Return False
                    Dim r As Integer = cur.RowIndex + If(action = UltraGridAction.AboveCell, -1, 1)
                    If r < 0 OrElse r >= View.RowCount Then Return False
                    View.CurrentCell = View.Rows(r).Cells(cur.ColumnIndex)
                Case UltraGridAction.NextCell, UltraGridAction.NextCellByTab, UltraGridAction.PrevCell, UltraGridAction.PrevCellByTab
                    If cur Is Nothing Then Return False
                    Dim fwd As Boolean = action = UltraGridAction.NextCell OrElse action = UltraGridAction.NextCellByTab
                    Dim cols As List(Of DataGridViewColumn) = ShownColumns()
                    Dim pos As Integer = cols.IndexOf(View.Columns(cur.ColumnIndex)) + If(fwd, 1, -1)
                    Dim r As Integer = cur.RowIndex
                    If pos < 0 OrElse pos >= cols.Count Then
                        r += If(fwd, 1, -1)
                        If r < 0 OrElse r >= View.RowCount Then Return False
                        pos = If(fwd, 0, cols.Count - 1)
                    End If
                    View.CurrentCell = View.Rows(r).Cells(cols(pos).Index)
                Case UltraGridAction.Copy, UltraGridAction.Cut
                    If cur Is Nothing Then Return False
                    Dim data As DataObject = View.GetClipboardContent()
                    If data IsNot Nothing Then Clipboard.SetDataObject(data)
                    If action = UltraGridAction.Cut AndAlso Not View.ReadOnly Then
                        For Each c As DataGridViewCell In View.SelectedCells
                            Dim uc As UltraGridCell = CellAt(c.RowIndex, c.ColumnIndex)
                            If uc IsNot Nothing AndAlso Not c.ReadOnly Then uc.Value = Nothing
                        Next
                    End If
                ' Only clipboard text is pasted, as one value into the active cell, whatever the
                ' selection or AllowMultiCellOperations allows. The real grid can paste a block of
                ' cells.
                Case UltraGridAction.Paste
                    If cur Is Nothing OrElse View.ReadOnly OrElse Not Clipboard.ContainsText() Then Return False
                    Dim uc As UltraGridCell = ActiveCell
                    If uc IsNot Nothing AndAlso Not cur.ReadOnly Then uc.Value = Clipboard.GetText().TrimEnd(ControlChars.Cr, ControlChars.Lf)
                Case UltraGridAction.DeleteRows
                    For Each r As UltraGridRow In Selected.Rows
                        DeleteRow(r)
                    Next
                ' SelectCellRange, and any action not listed above, does nothing and gives False
                ' here.
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Private Sub View_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs)
            Dim c As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If c Is Nothing Then Return
            Dim v As Object = c.Value
            If TypeOf View.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then
                e.Value = (v IsNot Nothing AndAlso Not TypeOf v Is DBNull AndAlso CBool(v))
            Else
                e.Value = UltraGridCell.FormatValue(v, c.Column)
            End If
        End Sub

        Private Sub View_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs)
            Dim c As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If c Is Nothing Then Return
            Dim v As Object = e.Value
            Dim vl As ValueList = TryCast(c.Column.ValueList, ValueList)
            If vl IsNot Nothing AndAlso v IsNot Nothing Then
                For Each it As ValueListItem In vl.ValueListItems
                    If it.DisplayText = v.ToString() Then v = it.DataValue : Exit For
                Next
            End If
            Dim a As New BeforeCellUpdateEventArgs(c, v)
            RaiseEvent BeforeCellUpdate(Me, a)
            If a.Cancel Then Return
            Try
                c.Value = v
            Catch ex As Exception
                Dim d As New CellDataErrorEventArgs
                RaiseEvent CellDataError(Me, d)
                Return
            End Try
            RaiseEvent AfterCellUpdate(Me, New CellEventArgs(c))
        End Sub

        Private Sub View_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            Dim c As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If c Is Nothing Then Return
            Dim f As Font = Font
            _layout.Override.RowAppearance.ApplyTo(e.CellStyle, f)
            _layout.Override.CellAppearance.ApplyTo(e.CellStyle, f)
            c.Column.CellAppearance.ApplyTo(e.CellStyle, f)
            c.Row.Appearance.ApplyTo(e.CellStyle, f)
            c.Appearance.ApplyTo(e.CellStyle, f)
        End Sub

        Private _lastRow As UltraGridRow
        Private Sub View_CurrentCellChanged(sender As Object, e As EventArgs)
            If _binding Then Return
            If View.CurrentCell IsNot Nothing Then RaiseEvent AfterCellActivate(Me, EventArgs.Empty)
            Dim r As UltraGridRow = ActiveRow
            If r IsNot _lastRow Then
                _lastRow = r
                If r IsNot Nothing Then RaiseEvent AfterRowActivate(Me, EventArgs.Empty)
            End If
        End Sub

        Private Sub View_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)
            Dim c As UltraGridCell = CellAt(e.RowIndex, e.ColumnIndex)
            If c IsNot Nothing AndAlso c.Column.CellActivation <> Activation.AllowEdit Then e.Cancel = True : Return
            Dim a As New CancelEventArgs
            RaiseEvent BeforeEnterEditMode(Me, a)
            e.Cancel = a.Cancel
            If Not e.Cancel Then BeginInvokeIfCreated(Sub() RaiseEvent AfterEnterEditMode(Me, EventArgs.Empty))
        End Sub

        Private Sub BeginInvokeIfCreated(a As Action)
            If IsHandleCreated Then BeginInvoke(a) Else a()
        End Sub

        Private Sub Editor_TextChanged(sender As Object, e As EventArgs)
            If View.IsCurrentCellInEditMode AndAlso View.EditingControl Is sender AndAlso ActiveCell IsNot Nothing Then RaiseEvent CellChange(Me, New CellEventArgs(ActiveCell))
        End Sub

        Private Sub View_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs)
            If Not View.IsCurrentCellInEditMode Then Return
            Dim a As New BeforeExitEditModeEventArgs()
            RaiseEvent BeforeExitEditMode(Me, a)
            If a.Cancel Then e.Cancel = True
        End Sub

        Private Sub View_ColumnDisplayIndexChanged(sender As Object, e As DataGridViewColumnEventArgs)
            If _binding Then Return
            Dim c As UltraGridColumn = TryCast(e.Column.Tag, UltraGridColumn)
            If c Is Nothing Then Return
            c.Header.VisiblePositionSilently(e.Column.DisplayIndex)
            RaiseEvent AfterColPosChanged(Me, New AfterColPosChangedEventArgs(PosChanged.Moved))
        End Sub

        Private Sub View_Scroll(sender As Object, e As ScrollEventArgs)
            If e.ScrollOrientation = ScrollOrientation.VerticalScroll Then
                Dim region As RowScrollRegion = _layout.RowScrollRegions(0)
                Dim a As New BeforeRowRegionScrollEventArgs()
                ' The event comes after the view has already scrolled, and Cancel is never read,
                ' so a handler can't stop the scroll. The real grid raises it before scrolling and
                ' honours Cancel. The same holds for BeforeColRegionScroll below.
                RaiseEvent BeforeRowRegionScroll(Me, a)
                RaiseEvent AfterRowRegionScroll(Me, New RowScrollRegionEventArgs(region))
            Else
                Dim region As New ColScrollRegion With {.Grid = Me}
                Dim a As New BeforeColRegionScrollEventArgs()
                RaiseEvent BeforeColRegionScroll(Me, a)
                RaiseEvent AfterColRegionScroll(Me, New ColScrollRegionEventArgs(region))
            End If
        End Sub
    End Class

    ''' <summary>Drop-down that lists the rows of its DataSource: a Windows Forms ComboBox.</summary>
    Public Class UltraCombo
        Inherits ComboBox
        Implements ISupportInitialize
        ''' <summary>
        ''' ValueChanged is raised on each SelectedIndexChanged outside a DataSource assignment. The
        ''' list is a plain ComboBox with one text per row, not the multi-column drop-down grid of
        ''' the real UltraCombo.
        ''' </summary>
        Public Event ValueChanged As EventHandler
        Public Sub New()
            MyBase.DropDownStyle = ComboBoxStyle.DropDownList
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        ''' <summary>
        ''' CharacterCasing and DisplayStyle are only stored and never passed to the ComboBox,
        ''' unlike the real control, which applies them.
        ''' </summary>
        Public Property CharacterCasing As CharacterCasing
        Private _style As UltraComboStyle = UltraComboStyle.DropDownList
        Public Shadows Property DropDownStyle As UltraComboStyle
            Get
                Return _style
            End Get
            Set(value As UltraComboStyle)
                _style = value
                MyBase.DropDownStyle = If(value = UltraComboStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property
        Public Property DisplayStyle As EmbeddableElementDisplayStyle
        Public Property Value As Object
            Get
                Return If(String.IsNullOrEmpty(ValueMember), SelectedItem, SelectedValue)
            End Get
            Set(value As Object)
                If String.IsNullOrEmpty(ValueMember) Then SelectedItem = value Else SelectedValue = value
            End Set
        End Property
        ' Binding selects the first row of a ComboBox; an UltraCombo's Value does not change then.
        Private _binding As Boolean
        Public Shadows Property DataSource As Object
            Get
                Return MyBase.DataSource
            End Get
            Set(value As Object)
                _binding = True
                Try
                    MyBase.DataSource = value
                Finally
                    _binding = False
                End Try
            End Set
        End Property
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If Not _binding Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Prints a grid: a PrintDocument that prints the grid's rows as text lines.</summary>
    Public Class UltraGridPrintDocument
        Inherits System.Drawing.Printing.PrintDocument
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
        Public Property Grid As UltraGrid
        Public ReadOnly Property Header As New PageSection
        ''' <summary>
        ''' Footer is never printed, and Header prints only TextLeft. The real print document
        ''' renders the grid's own look rather than these text lines.
        ''' </summary>
        Public ReadOnly Property Footer As New PageSection
        Private _next As Integer
        Protected Overrides Sub OnBeginPrint(e As System.Drawing.Printing.PrintEventArgs)
            _next = 0
            MyBase.OnBeginPrint(e)
        End Sub
        Protected Overrides Sub OnPrintPage(e As System.Drawing.Printing.PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            If Grid Is Nothing Then Return
            Dim lines As List(Of String) = GridText.Lines(Grid)
            Dim y As Single = e.MarginBounds.Top
            ' Pages are printed as tab-joined text in a fixed 8-point Courier New font, with no
            ' column widths, borders or cell appearances.
            Using f As New Font("Courier New", 8)
                If Not String.IsNullOrEmpty(Header.TextLeft) Then
                    e.Graphics.DrawString(Header.TextLeft, f, Brushes.Black, e.MarginBounds.Left, y)
                    y += f.Height * 2
                End If
                While _next < lines.Count AndAlso y + f.Height < e.MarginBounds.Bottom
                    e.Graphics.DrawString(lines(_next), f, Brushes.Black, e.MarginBounds.Left, y)
                    y += f.Height
                    _next += 1
                End While
            End Using
            e.HasMorePages = _next < lines.Count
        End Sub
    End Class

    ''' <summary>Text of a printed page's header or footer.</summary>
    Public Class PageSection
        Public Property TextLeft As String
    End Class

    ''' <summary>The grid's visible columns and rows as text (for printing and the plain exports).</summary>
    Friend Module GridText
        Public Function VisibleColumns(grid As UltraGrid) As List(Of UltraGridColumn)
            Dim band As UltraGridBand = grid.DisplayLayout.Bands(0)
            Dim l As New List(Of UltraGridColumn)
            For i As Integer = 0 To band.Columns.Count - 1
                If Not band.Columns(i).Hidden Then l.Add(band.Columns(i))
            Next
            Return l.OrderBy(Function(c) c.Header.VisiblePosition).ToList()
        End Function
        Public Function Lines(grid As UltraGrid) As List(Of String)
            Dim cols As List(Of UltraGridColumn) = VisibleColumns(grid)
            Dim l As New List(Of String)
            l.Add(String.Join(vbTab, cols.Select(Function(c) c.Header.Caption)))
            For Each r As UltraGridRow In grid.Rows
                If r.Hidden Then Continue For
                l.Add(String.Join(vbTab, cols.Select(Function(c) r.Cells(c).Text)))
            Next
            Return l
        End Function
    End Module
End Namespace
