' Stands in for Infragistics.Win.UltraWinListView and Infragistics.Win.UltraWinSchedule (Infragistics NetAdvantage
' WinForms, not to be had here): the list view is a Windows Forms ListView in details view; the month view draws a
' month of days and lets a draw filter colour each day, as IMMS's communication calendar does.
Imports System.ComponentModel
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinListView
    Public Enum UltraListViewStyle
        Details = 0
        List = 1
        Icons = 2
        Tiles = 3
        Thumbnails = 4
    End Enum
    Public Enum SubItemTipStyle
        [Default] = 0
        Hide = 1
        FullText = 2
    End Enum
    Public Enum ColumnHeaderStyle
        [Default] = 0
    End Enum

    Public Class UltraListViewItemUIElement
        Inherits UIElement
    End Class
    Public Class UltraListViewItemConstituentUIElementBase
        Inherits UIElement
    End Class
    Public Class UltraListViewMainItemTextAreaUIElement
        Inherits UIElement
    End Class

    Public Class UltraListViewColumnBase
        Friend Owner As UltraListView
        Friend Header As System.Windows.Forms.ColumnHeader
        Public Property Key As String
        ''' <summary>
        ''' These four column settings are only stored in this stub and never reach the ListView, so
        ''' moving, sizing and sorting follow the ListView's own defaults, unlike Infragistics,
        ''' which applies them to the column.
        ''' </summary>
        Public Property AllowMoving As DefaultableBoolean
        Public Property AllowSizing As DefaultableBoolean
        Public Property AllowSorting As DefaultableBoolean
        Public Property ShowSortIndicators As DefaultableBoolean
        Private _text As String
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                If Header IsNot Nothing Then Header.Text = value
            End Set
        End Property
        Private _width As Integer = 100
        Public Property Width As Integer
            Get
                Return If(Header Is Nothing, _width, Header.Width)
            End Get
            Set(value As Integer)
                _width = value
                If Header IsNot Nothing Then Header.Width = value
            End Set
        End Property
    End Class
    Public Class UltraListViewMainColumn
        Inherits UltraListViewColumnBase
    End Class
    Public Class UltraListViewSubItemColumn
        Inherits UltraListViewColumnBase
    End Class

    Public Class SubItemColumnsCollection
        Inherits KeyedItemList(Of UltraListViewSubItemColumn)
        Private ReadOnly _owner As UltraListView
        Friend Sub New(owner As UltraListView)
            MyBase.New(Function(c As UltraListViewSubItemColumn, key As String) c.Key = key, False)
            _owner = owner
        End Sub
        Public Function Add(column As UltraListViewSubItemColumn) As UltraListViewSubItemColumn
            List.Add(column)
            _owner.AddColumn(column)
            Return column
        End Function
        Public Function Add(key As String) As UltraListViewSubItemColumn
            Return Add(New UltraListViewSubItemColumn With {.Key = key, .Text = key})
        End Function
        Public Sub Clear()
            For Each c As UltraListViewSubItemColumn In List
                If c.Header IsNot Nothing Then _owner.Lv.Columns.Remove(c.Header)
            Next
            List.Clear()
        End Sub
    End Class

    Public Class UltraListViewSubItem
        Friend Item As UltraListViewItem
        Friend Column As UltraListViewSubItemColumn
        Private _value As Object
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(v As Object)
                _value = v
                Item.Sync()
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return If(_value Is Nothing, "", _value.ToString())
            End Get
        End Property
    End Class

    Public Class SubItemsCollection
        Private ReadOnly _item As UltraListViewItem
        Friend ReadOnly Map As New Dictionary(Of String, UltraListViewSubItem)
        Friend Sub New(item As UltraListViewItem)
            _item = item
        End Sub
        Default Public ReadOnly Property Item(key As String) As UltraListViewSubItem
            Get
                Dim s As UltraListViewSubItem = Nothing
                If Not Map.TryGetValue(key, s) Then
                    s = New UltraListViewSubItem With {.Item = _item}
                    Map(key) = s
                End If
                Return s
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return If(_item.Owner Is Nothing, Map.Count, _item.Owner.SubItemColumns.Count)
            End Get
        End Property
    End Class

    ''' <summary>One row of the list view: its Value in the main column and one sub item per sub item column.</summary>
    Public Class UltraListViewItem
        Friend Owner As UltraListView
        Friend LvItem As New ListViewItem
        Public Sub New()
            SubItems = New SubItemsCollection(Me)
        End Sub
        Public Sub New(value As Object)
            Me.New()
            Me.Value = value
        End Sub
        Public ReadOnly Property SubItems As SubItemsCollection
        Public ReadOnly Property Appearance As New Appearance
        Public Property Tag As Object
        Public Property Key As String
        Private _value As Object
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(v As Object)
                _value = v
                Sync()
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return If(_value Is Nothing, "", _value.ToString())
            End Get
        End Property
        ' A list that is not shown has nothing to scroll (Mono's ListView loops scrolling one).
        Public Sub BringIntoView()
            If Owner IsNot Nothing AndAlso LvItem.ListView IsNot Nothing AndAlso LvItem.ListView.Visible Then LvItem.EnsureVisible()
        End Sub
        ''' <summary>
        ''' Appearance is copied onto the ListView item only here, so an appearance change made
        ''' after the item was added shows only after the next Value change or column add, unlike
        ''' Infragistics, which redraws the item when its appearance changes.
        ''' </summary>
        Friend Sub Sync()
            LvItem.Text = Text
            If Owner Is Nothing Then Return
            While LvItem.SubItems.Count < Owner.SubItemColumns.Count + 1
                LvItem.SubItems.Add("")
            End While
            For i As Integer = 0 To Owner.SubItemColumns.Count - 1
                LvItem.SubItems(i + 1).Text = SubItems(Owner.SubItemColumns(i).Key).Text
            Next
            If Not Appearance.ForeColor.IsEmpty Then LvItem.ForeColor = Appearance.ForeColor
            If Not Appearance.BackColor.IsEmpty Then LvItem.BackColor = Appearance.BackColor
            If Appearance.FontData.Bold <> DefaultableBoolean.Default OrElse Appearance.FontData.Italic <> DefaultableBoolean.Default Then
                LvItem.Font = Appearance.FontData.ApplyTo(Owner.Font)
            End If
            If TypeOf Appearance.Image Is Integer Then LvItem.ImageIndex = CInt(Appearance.Image)
        End Sub
    End Class

    Public Class UltraListViewItemsCollection
        Inherits ItemList(Of UltraListViewItem)
        Private ReadOnly _owner As UltraListView
        Friend Sub New(owner As UltraListView)
            _owner = owner
        End Sub
        Public Function Add(item As UltraListViewItem) As UltraListViewItem
            item.Owner = _owner
            List.Add(item)
            item.Sync()
            _owner.Lv.Items.Add(item.LvItem)
            Return item
        End Function
        Public Function Add(key As String, value As Object) As UltraListViewItem
            Return Add(New UltraListViewItem(value) With {.Key = key})
        End Function
        Public Sub Remove(item As UltraListViewItem)
            List.Remove(item)
            _owner.Lv.Items.Remove(item.LvItem)
        End Sub
        Public Sub RemoveAt(index As Integer)
            Remove(List(index))
        End Sub
        Public Sub Clear()
            List.Clear()
            _owner.Lv.Items.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' Apart from FullRowSelect and ImageList, every setting here is only stored and has no effect
    ''' on the ListView in this stub, unlike Infragistics, which applies them to the details view.
    ''' </summary>
    Public Class UltraListViewDetailsSettings
        Friend Owner As UltraListView
        Public Property AllowColumnMoving As Boolean
        Public Property AllowColumnSorting As Boolean
        Public Property ColumnHeaderBorderStyle As UIElementBorderStyle
        Public Property ColumnHeaderStyle As HeaderStyle
        Public Property ColumnsShowSortIndicators As Boolean
        Public Property SubItemTipStyle As SubItemTipStyle
        Public Property FullRowSelect As Boolean
            Get
                Return Owner.Lv.FullRowSelect
            End Get
            Set(value As Boolean)
                Owner.Lv.FullRowSelect = value
            End Set
        End Property
        Public Property ImageList As ImageList
            Get
                Return Owner.Lv.SmallImageList
            End Get
            Set(value As ImageList)
                Owner.Lv.SmallImageList = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' These item settings are only stored in this stub and nothing reads them, whereas
    ''' Infragistics applies them to the items.
    ''' </summary>
    Public Class UltraListViewItemSettings
        Public Property AllowEdit As DefaultableBoolean
        Public Property Appearance As New Appearance
        Public Property HideSelection As Boolean
    End Class
    ''' <summary>
    ''' Only a horizontal appearance is kept here, and nothing applies it to the ListView's scroll
    ''' bar.
    ''' </summary>
    Public Class ScrollBarLook
        Private _h As Appearance
        Public Property AppearanceHorizontal As Appearance
            Get
                If _h Is Nothing Then _h = New Appearance
                Return _h
            End Get
            Set(value As Appearance)
                _h = value
            End Set
        End Property
        Public ReadOnly Property HasAppearanceHorizontal As Boolean
            Get
                Return _h IsNot Nothing
            End Get
        End Property
    End Class

    ''' <summary>List view: a Windows Forms ListView in details view.</summary>
    Public Class UltraListView
        Inherits Control
        Implements ISupportInitialize
        Friend ReadOnly Lv As New ListView With {.View = System.Windows.Forms.View.Details, .Dock = DockStyle.Fill, .HideSelection = False}
        Private ReadOnly _main As New UltraListViewMainColumn
        Public Sub New()
            Items = New UltraListViewItemsCollection(Me)
            SubItemColumns = New SubItemColumnsCollection(Me)
            ViewSettingsDetails = New UltraListViewDetailsSettings With {.Owner = Me}
            Controls.Add(Lv)
            AddColumn(_main)
            AddHandler Lv.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler Lv.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler Lv.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler Lv.KeyDown, Sub(s, e) OnKeyDown(e)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Friend Sub AddColumn(c As UltraListViewColumnBase)
            c.Owner = Me
            Dim w As Integer = c.Width
            c.Header = Lv.Columns.Add(If(c.Text, c.Key), w)
            For Each it As UltraListViewItem In Items
                it.Sync()
            Next
        End Sub
        Public ReadOnly Property Items As UltraListViewItemsCollection
        Public ReadOnly Property SubItemColumns As SubItemColumnsCollection
        Public ReadOnly Property MainColumn As UltraListViewMainColumn
            Get
                Return _main
            End Get
        End Property
        Public ReadOnly Property ViewSettingsDetails As UltraListViewDetailsSettings
        Public ReadOnly Property ItemSettings As New UltraListViewItemSettings
        Public ReadOnly Property ScrollBarLook As New ScrollBarLook
        ''' <summary>
        ''' Never consulted in this stub, so a draw filter has no effect on the list, unlike
        ''' Infragistics, which passes the list's elements through it while drawing.
        ''' </summary>
        Public Property DrawFilter As IUIElementDrawFilter
        ''' <summary>
        ''' Stored only; the control's Appearance is not applied to the ListView in this stub.
        ''' </summary>
        Public Property Appearance As New Appearance
        Private _style As UltraListViewStyle
        ''' <summary>
        ''' Every style other than Details maps to the ListView's List view here, so Icons, Tiles
        ''' and Thumbnails look the same as List, unlike Infragistics, which draws each style
        ''' differently.
        ''' </summary>
        Public Overloads Property View As UltraListViewStyle
            Get
                Return _style
            End Get
            Set(value As UltraListViewStyle)
                _style = value
                Me.Lv.View = If(value = UltraListViewStyle.Details, System.Windows.Forms.View.Details, System.Windows.Forms.View.List)
            End Set
        End Property
        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            Me.Lv.Font = Font
        End Sub
    End Class
End Namespace

Namespace Infragistics.Shared
    Public Interface ISelectableItem
        ReadOnly Property IsSelected As Boolean
    End Interface
End Namespace

Namespace Infragistics.Win.UltraWinSchedule
    Public Enum WeekHeaderDisplayStyle
        [Default] = 0
        None = 1
        WeekNumber = 2
        FirstAndLastDaysOfWeek = 3
    End Enum

    ''' <summary>One day of the calendar.</summary>
    Public Class Day
        Implements Infragistics.Shared.ISelectableItem
        Friend Info As UltraCalendarInfo
        Friend Sub New(info As UltraCalendarInfo, d As Date)
            Me.Info = info
            Me.Date = d.Date
        End Sub
        Public ReadOnly Property [Date] As Date
        Public Property Selected As Boolean
            Get
                Return Info.SelectedDays.Contains([Date])
            End Get
            Set(value As Boolean)
                If value Then Info.SelectedDays.Add([Date]) Else Info.SelectedDays.Remove([Date])
                Info.Changed()
            End Set
        End Property
        Public ReadOnly Property IsSelected As Boolean Implements Infragistics.Shared.ISelectableItem.IsSelected
            Get
                Return Selected
            End Get
        End Property
    End Class

    ''' <summary>Working hours of a day of the week.</summary>
    Public Class DayOfWeek
        Public Property IsWorkDay As Boolean = True
        Public Property WorkDayStartTime As Date = Date.MinValue.AddHours(8)
        Public Property WorkDayEndTime As Date = Date.MinValue.AddHours(17)
    End Class

    Public Class Appointment
        Public Property Locked As Boolean
    End Class

    Public Class TimeSlot
        Public Property StartTime As Date
        Public Property EndTime As Date
        Public Property DayView As UltraDayView
    End Class
    ''' <summary>Only its calendar info is read (through a time slot).</summary>
    Public Class UltraDayView
        Inherits Control
        Public Property CalendarInfo As UltraCalendarInfo
    End Class

    Public Class SelectedDateRangesCollection
        Private ReadOnly _info As UltraCalendarInfo
        Friend Sub New(info As UltraCalendarInfo)
            _info = info
        End Sub
        Public Sub Clear()
            _info.SelectedDays.Clear()
            _info.Changed()
        End Sub
        Public Sub Add(start As Date, [end] As Date)
            Dim d As Date = start.Date
            While d <= [end].Date
                _info.SelectedDays.Add(d)
                d = d.AddDays(1)
            End While
            _info.Changed()
        End Sub
    End Class

    Public Class AfterActiveDayChangedEventArgs
        Inherits EventArgs
        Public Sub New(day As Day)
            Me.Day = day
        End Sub
        Public ReadOnly Property Day As Day
    End Class
    Public Class DisplayAppointmentDialogEventArgs
        Inherits CancelEventArgs
        Public Sub New(appointment As Appointment)
            Me.Appointment = appointment
        End Sub
        Public ReadOnly Property Appointment As Appointment
    End Class
    Public Class BeforeActiveOwnerChangedEventArgs
        Inherits CancelEventArgs
    End Class
    Public Class BeforeAppointmentEditEventArgs
        Inherits CancelEventArgs
    End Class
    Public Class BeforeNoteEditEventArgs
        Inherits CancelEventArgs
    End Class
    Public Class AfterScrollEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>The calendar's days, selection, active day and working hours.</summary>
    Public Class UltraCalendarInfo
        Inherits Component
        Friend ReadOnly SelectedDays As New HashSet(Of Date)
        Private ReadOnly _days As New Dictionary(Of Date, Day)
        Private ReadOnly _dow As New Dictionary(Of System.DayOfWeek, DayOfWeek)
        Private _active As Day
        Friend Event ChangedInternal As EventHandler
        Public Event AfterActiveDayChanged As EventHandler(Of AfterActiveDayChangedEventArgs)
        ''' <summary>
        ''' Never raised in this stub, since it has no appointment dialog, whereas Infragistics
        ''' raises it before showing one.
        ''' </summary>
        Public Event BeforeDisplayAppointmentDialog As EventHandler(Of DisplayAppointmentDialogEventArgs)
        Public Sub New()
            SelectedDateRanges = New SelectedDateRangesCollection(Me)
            For Each d As System.DayOfWeek In [Enum].GetValues(GetType(System.DayOfWeek))
                _dow(d) = New DayOfWeek With {.IsWorkDay = d <> System.DayOfWeek.Saturday AndAlso d <> System.DayOfWeek.Sunday}
            Next
        End Sub
        Public ReadOnly Property SelectedDateRanges As SelectedDateRangesCollection
        ''' <summary>
        ''' MinDate and MaxDate are only stored here: neither scrolling nor GetDay checks them,
        ''' unlike Infragistics, which keeps the calendar within that range.
        ''' </summary>
        Public Property MinDate As Date = Date.MinValue
        Public Property MaxDate As Date = Date.MaxValue
        Public ReadOnly Property DaysOfWeek(d As System.DayOfWeek) As DayOfWeek
            Get
                Return _dow(d)
            End Get
        End Property
        Public Function GetDay(d As Date, create As Boolean) As Day
            Dim day As Day = Nothing
            If Not _days.TryGetValue(d.Date, day) AndAlso create Then
                day = New Day(Me, d)
                _days(d.Date) = day
            End If
            Return day
        End Function
        Public Property ActiveDay As Day
            Get
                Return _active
            End Get
            Set(value As Day)
                If value Is _active Then Return
                _active = value
                Changed()
                If value IsNot Nothing Then RaiseEvent AfterActiveDayChanged(Me, New AfterActiveDayChangedEventArgs(value))
            End Set
        End Property
        Friend Sub Changed()
            RaiseEvent ChangedInternal(Me, EventArgs.Empty)
        End Sub
    End Class

    Namespace MonthViewSingle
        Public Class DayUIElement
            Inherits UIElement
            Public Sub New(parent As UIElement, rect As Rectangle, day As Day)
                MyBase.New(parent, rect, day)
            End Sub
            Public ReadOnly Property [Date] As Date
                Get
                    Return DirectCast(GetContext(), Day).Date
                End Get
            End Property
        End Class
        Public Class DayNumberUIElement
            Inherits UIElement
            Public Sub New(parent As UIElement, rect As Rectangle, day As Day)
                MyBase.New(parent, rect, day)
            End Sub
        End Class
    End Namespace
    Namespace MonthViewMulti
        ''' <summary>
        ''' Date is never set in this stub, so it always gives the default Date, unlike
        ''' Infragistics, where it gives the date of the element's day.
        ''' </summary>
        Public Class DayUIElement
            Inherits UIElement
            Public ReadOnly Property [Date] As Date
        End Class
    End Namespace
    Namespace WeekView
        ''' <summary>
        ''' As in the multi-month element, Date here always gives the default Date rather than the
        ''' element's day.
        ''' </summary>
        Public Class DayUIElement
            Inherits UIElement
            Public ReadOnly Property [Date] As Date
        End Class
        Public Class DayNumberUIElement
            Inherits UIElement
        End Class
    End Namespace
    Namespace DayView
        Public Class TimeSlotUIElement
            Inherits UIElement
        End Class
    End Namespace

    ''' <summary>A month of days, six weeks of seven; the arrows scroll a month; a click makes a day active. A draw filter
    ''' may colour each day element (DrawPhase.BeforeDrawElement).</summary>
    Public Class UltraMonthViewSingle
        Inherits Control
        Implements ISupportInitialize
        Private _info As UltraCalendarInfo
        Private _first As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
        Private ReadOnly _elements As New List(Of MonthViewSingle.DayUIElement)
        ''' <summary>
        ''' Of these four events, only AfterScroll is raised in this stub; the other three never
        ''' fire, whereas Infragistics raises them before the matching change or edit.
        ''' </summary>
        Public Event AfterScroll As EventHandler(Of AfterScrollEventArgs)
        Public Event BeforeActiveOwnerChanged As EventHandler(Of BeforeActiveOwnerChangedEventArgs)
        Public Event BeforeAppointmentEdit As EventHandler(Of BeforeAppointmentEditEventArgs)
        Public Event BeforeNoteEdit As EventHandler(Of BeforeNoteEditEventArgs)
        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            CalendarInfo = New UltraCalendarInfo()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        ''' <summary>
        ''' Stored only; this stub draws no week headers whatever the style, unlike Infragistics,
        ''' which shows week numbers or the first and last days of each week as chosen.
        ''' </summary>
        Public Property WeekHeaderDisplayStyle As WeekHeaderDisplayStyle
        Public Property DrawFilter As IUIElementDrawFilter
        Public Property CalendarInfo As UltraCalendarInfo
            Get
                Return _info
            End Get
            Set(value As UltraCalendarInfo)
                If _info IsNot Nothing Then RemoveHandler _info.ChangedInternal, AddressOf InfoChanged
                _info = value
                If _info IsNot Nothing Then AddHandler _info.ChangedInternal, AddressOf InfoChanged
                Invalidate()
            End Set
        End Property
        Private Sub InfoChanged(sender As Object, e As EventArgs)
            Invalidate()
        End Sub
        ''' <summary>The first day of the month shown.</summary>
        Public ReadOnly Property FirstVisibleDay As Day
            Get
                Return _info.GetDay(_first, True)
            End Get
        End Property
        Public Sub ScrollDayIntoView(d As Date, activate As Boolean)
            Dim m As New Date(d.Year, d.Month, 1)
            If m <> _first Then
                _first = m
                Invalidate()
                RaiseEvent AfterScroll(Me, New AfterScrollEventArgs())
            End If
            If activate Then _info.ActiveDay = _info.GetDay(d, True)
        End Sub
        Private ReadOnly Property HeaderHeight As Integer
            Get
                Return Font.Height * 2 + 6
            End Get
        End Property
        ''' <summary>
        ''' The grid always starts on the Sunday on or before the first of the month, and the header
        ''' row takes day names from index 0, which is Sunday. The culture's first day of the week
        ''' is therefore ignored, unlike Infragistics, which follows the calendar's first day of the
        ''' week.
        ''' </summary>
        Private Function GridStart() As Date
            Return _first.AddDays(-CInt(_first.DayOfWeek))
        End Function
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.Clear(SystemColors.Window)
            Dim hh As Integer = HeaderHeight
            Dim title As String = _first.ToString("MMMM yyyy")
            Using bold As New Font(Font, FontStyle.Bold)
                TextRenderer.DrawText(g, title, bold, New Rectangle(0, 0, Width, Font.Height + 4), ForeColor, TextFormatFlags.HorizontalCenter)
            End Using
            TextRenderer.DrawText(g, "<", Font, New Rectangle(2, 0, 20, Font.Height + 4), ForeColor)
            TextRenderer.DrawText(g, ">", Font, New Rectangle(Width - 22, 0, 20, Font.Height + 4), ForeColor)
            Dim cw As Single = Width / 7.0F
            Dim ch As Single = (Height - hh) / 6.0F
            For i As Integer = 0 To 6
                Dim dn As String = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.AbbreviatedDayNames(i)
                TextRenderer.DrawText(g, dn, Font, New Rectangle(CInt(i * cw), Font.Height + 4, CInt(cw), Font.Height), SystemColors.GrayText, TextFormatFlags.HorizontalCenter)
            Next
            _elements.Clear()
            Dim d As Date = GridStart()
            For w As Integer = 0 To 5
                For i As Integer = 0 To 6
                    Dim r As New Rectangle(CInt(i * cw), hh + CInt(w * ch), CInt(cw), CInt(ch))
                    Dim day As Day = _info.GetDay(d, True)
                    Dim el As New MonthViewSingle.DayUIElement(Nothing, r, day)
                    Dim num As New MonthViewSingle.DayNumberUIElement(el, New Rectangle(r.X, r.Y, r.Width, Font.Height + 2), day)
                    _elements.Add(el)
                    Dim ad As New AppearanceData With {.BackColor = If(d.Month = _first.Month, SystemColors.Window, SystemColors.Control), .ForeColor = If(d.Month = _first.Month, ForeColor, SystemColors.GrayText), .BorderColor = SystemColors.ControlDark, .FontData = New FontData}
                    If day.Selected Then ad.BackColor = SystemColors.Highlight : ad.ForeColor = SystemColors.HighlightText
                    For Each part As UIElement In New UIElement() {el, num}
                        Dim p As New UIElementDrawParams With {.Element = part, .Graphics = g, .AppearanceData = ad, .Font = Font}
                        Dim handled As Boolean = False
                        If DrawFilter IsNot Nothing AndAlso (DrawFilter.GetPhasesToFilter(p) And DrawPhase.BeforeDrawElement) <> 0 Then
                            handled = DrawFilter.DrawElement(DrawPhase.BeforeDrawElement, p)
                        End If
                        ad = p.AppearanceData
                        If handled Then Continue For
                        If part Is el Then
                            Using b As New SolidBrush(ad.BackColor)
                                g.FillRectangle(b, r)
                            End Using
                            Using pen As New Pen(ad.BorderColor)
                                g.DrawRectangle(pen, r.X, r.Y, r.Width - 1, r.Height - 1)
                            End Using
                        Else
                            Dim f As Font = If(ad.FontData IsNot Nothing AndAlso ad.FontData.Bold = DefaultableBoolean.True, New Font(Font, FontStyle.Bold), Font)
                            TextRenderer.DrawText(g, d.Day.ToString(), f, num.Rect, ad.ForeColor, TextFormatFlags.Right)
                        End If
                    Next
                    d = d.AddDays(1)
                Next
            Next
        End Sub
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If e.Y < Font.Height + 4 Then
                If e.X < 24 Then ScrollMonths(-1)
                If e.X > Width - 24 Then ScrollMonths(1)
            Else
                For Each el As MonthViewSingle.DayUIElement In _elements
                    ' A click always clears the selection and selects just the clicked day, so
                    ' Ctrl- and Shift-clicks cannot extend it here, unlike Infragistics, which
                    ' supports multiple selection.
                    If el.Rect.Contains(e.Location) Then
                        _info.SelectedDateRanges.Clear()
                        DirectCast(el.GetContext(), Day).Selected = True
                        _info.ActiveDay = DirectCast(el.GetContext(), Day)
                        Exit For
                    End If
                Next
            End If
            MyBase.OnMouseDown(e)
        End Sub
        Private Sub ScrollMonths(n As Integer)
            _first = _first.AddMonths(n)
            Invalidate()
            RaiseEvent AfterScroll(Me, New AfterScrollEventArgs())
        End Sub
    End Class
End Namespace
