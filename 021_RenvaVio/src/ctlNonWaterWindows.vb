' Lists a collection of non-water windows in a list view, one row per window, and lets the user
' add, edit and delete entries through a properties dialog. Assigning NonWWindows rebuilds the
' list through Popluate, and every add, edit, delete and double-click rebuilds it again
' afterwards. Each row's Tag holds the window object itself, so the selected rows map straight
' back to entries in the collection. SystemDevice should be assigned before adding, because new
' windows take it as their DeviceRef and get their ID from its system's counter. The Edit and
' Delete buttons are enabled or disabled as the selection changes.
Option Compare Text
Option Explicit On 
Option Strict On

Imports L337Toolkit
Imports GenericCommManager
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports IMSCore.IMMSTools

Partial Public Class ctlNonWaterWindows : Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Private le_eh As New UnexpectedExceptionHandler("ctlNonWaterWindows")
    Private m_oDev As ISystemDevice
    Private m_oNonWW As NonWaterWindows


    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' The setter only stores the device and does not rebuild the list.
    ''' </summary>
    Public Property SystemDevice() As ISystemDevice
        Get
            Return m_oDev
        End Get
        Set(ByVal oDev As ISystemDevice)
            m_oDev = oDev

        End Set
    End Property

    ''' <summary>
    ''' Assigning the collection rebuilds the list at once; assigning Nothing leaves the list empty.
    ''' </summary>
    Public Property NonWWindows() As NonWaterWindows
        Get
            Return m_oNonWW
        End Get
        Set(ByVal Value As NonWaterWindows)
            m_oNonWW = Value
            Popluate()
        End Set
    End Property

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Rebuilds every row from scratch. When called off the UI thread, it calls itself again on the
    ''' UI thread through the InvokePopluate delegate.
    ''' </summary>
    Private Sub Popluate()
        Dim item As ListViewItem
        Dim sRepeats As String

        Dim nww As NonWaterWindow

        Try

            ' Invoke runs the delegate synchronously on the thread that created the control, where
            ' the ListView can be changed.
            If Me.InvokeRequired Then

                Dim d As New InvokePopluate(AddressOf Popluate)
                Me.Invoke(d)

            Else
                Me.lvwNonWW.Items.Clear()

                If m_oNonWW Is Nothing Then
                    Exit Sub
                End If

                For Each nww In m_oNonWW
                    item = New ListViewItem
                    ' With H:mm, 9:05 am shows as 9:05 and 2:05 pm as 14:05. ToShortTimeString
                    ' uses the current culture's short time pattern instead.
                    If Is24HourFormat() Then
                        item.Text = nww.StartTime.ToString("H:mm")
                        item.SubItems.Add(nww.EndTime.ToString("H:mm"))
                    Else
                        item.Text = nww.StartTime.ToShortTimeString
                        item.SubItems.Add(nww.EndTime.ToShortTimeString)
                    End If

                    ' Option Compare Text makes these comparisons of enum names case-insensitive.
                    If "Once" = nww.RepeatType.ToString() Then
                        sRepeats = I18n.GetString("FRMD_ONCE_1803")
                    ElseIf "Daily" = nww.RepeatType.ToString().ToString() Then
                        sRepeats = I18n.GetString("FRMD_DAILY_1801")
                    ElseIf "Weekly" = nww.RepeatType.ToString() Then
                        sRepeats = I18n.GetString("FRMD_WEEKLY_1804")
                    ElseIf "Monthly" = nww.RepeatType.ToString() Then
                        sRepeats = I18n.GetString("FRMD_MONTHLY_1802")
                    ElseIf "Anually" = nww.RepeatType.ToString() Then
                        sRepeats = I18n.GetString("FRMD_ANUALLY_1800")
                    End If
                    item.SubItems.Add(sRepeats)
                    item.SubItems.Add(nww.Note)
                    ' The Tag holds a reference to the collection object, which the edit and
                    ' delete handlers read back.
                    item.Tag = nww
                    lvwNonWW.Items.Add(item)
                Next

                ' The rebuilt rows have no selection, so the button states are refreshed here.
                UpdateListViewDisplay()

            End If

        Catch ex As Exception
            le_eh.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Edit stays enabled even when several rows are selected; btnEdit_Click rejects that case.
    ''' </summary>
    Private Sub UpdateListViewDisplay()
        Try
            If Me.lvwNonWW.SelectedItems.Count > 0 Then
                Me.btnEdit.Enabled = True
                Me.btnDelete.Enabled = True
            Else
                Me.btnEdit.Enabled = False
                Me.btnDelete.Enabled = False
            End If

        Catch ex As Exception
            le_eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The new window is only added to the collection, and given an ID, when the dialog returns OK;
    ''' on any other result it is dropped.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim dlg As frmWaterWindowProperties
        Dim win As NonWaterWindow

        Try

            If m_oNonWW Is Nothing Then
                Exit Sub
            End If

            'create the form
            dlg = New frmWaterWindowProperties
            win = New NonWaterWindow

            win.DeviceRef = m_oDev
            win.InUse = True
            dlg.NonWW = win
            dlg.Text = I18n.GetString("CTLN_EDITNON_2042")

            'show the form
            If dlg.ShowDialog() = DialogResult.OK Then
                ' The ID comes from the owning system's NextId counter, which is then incremented.
                ' For example, NextId 7 gives this window ID 7 and leaves the counter at 8. The
                ' system is reached directly, through Site.System, or through Site.System of a
                ' controller; no ID is assigned for any other DeviceRef type.
                If TypeOf win.DeviceRef Is IMMSSystem Then
                    win.NonWaterWindowID = CType(win.DeviceRef, IMMSSystem).NextId(TableType.NonWaterWindow)
                    CType(win.DeviceRef, IMMSSystem).NextId(TableType.NonWaterWindow) += 1

                ElseIf TypeOf win.DeviceRef Is SiteBase Then
                    win.NonWaterWindowID = CType(win.DeviceRef, SiteBase).System.NextId(TableType.NonWaterWindow)
                    CType(win.DeviceRef, SiteBase).System.NextId(TableType.NonWaterWindow) += 1

                ElseIf TypeOf win.DeviceRef Is ControllerBase Then
                    win.NonWaterWindowID = CType(win.DeviceRef, ControllerBase).Site.System.NextId(TableType.NonWaterWindow)
                    CType(win.DeviceRef, ControllerBase).Site.System.NextId(TableType.NonWaterWindow) += 1

                End If
                m_oNonWW.Add(win)

            End If

            ' The list is rebuilt on every dialog result, OK or not.
            Popluate()

        Catch ex As Exception
            le_eh.HandleException(ex, True)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Exactly one row must be selected; the dialog gets the same object that sits in the
    ''' collection, and the list is rebuilt whatever the dialog returns.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim win As NonWaterWindow
        Dim dlg As frmWaterWindowProperties

        Try

            If Me.lvwNonWW.SelectedItems.Count = 0 Then
                Exit Sub
            ElseIf Me.lvwNonWW.SelectedItems.Count > 1 Then
                MsgBox(I18n.GetString("CTLN_PLEASES_2129"), MsgBoxStyle.OkOnly, I18n.GetString("CTLN_EDITNON_2130"))
                Exit Sub
            End If

            'get the currently selected item
            win = CType(Me.lvwNonWW.SelectedItems(0).Tag, NonWaterWindow)
            dlg = New frmWaterWindowProperties
            dlg.NonWW = win
            dlg.ShowDialog()

            Popluate()

        Catch ex As Exception
            le_eh.HandleException(ex, True)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' The list is rebuilt only after the loop, so SelectedItems stays the same while each selected
    ''' window is removed from the collection by reference.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim nw As NonWaterWindow
        Dim i As Integer

        Try
            If Me.lvwNonWW.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            If MsgBox(I18n.GetString("CTLN_AREYOUS_2131"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For i = 0 To Me.lvwNonWW.SelectedItems.Count - 1
                    nw = CType(Me.lvwNonWW.SelectedItems(i).Tag, NonWaterWindow)
                    m_oNonWW.Remove(nw)
                Next

            Else
                Exit Sub
            End If

            Popluate()

        Catch ex As Exception
            le_eh.HandleException(ex, True)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' With several rows selected, the dialog opens only the first one.
    ''' </summary>
    Private Sub lvwNonWW_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwNonWW.DoubleClick
        Dim nw As NonWaterWindow
        Dim dlg As frmWaterWindowProperties

        Try

            If Me.lvwNonWW.SelectedItems.Count = 0 Then
                Exit Sub
            End If

            nw = CType(Me.lvwNonWW.SelectedItems(0).Tag, NonWaterWindow)
            dlg = New frmWaterWindowProperties

            dlg.NonWW = nw
            dlg.ShowDialog()

            Popluate()

        Catch ex As Exception
            le_eh.HandleException(ex, True)

        Finally
        End Try

    End Sub

    Private Sub lvwNonWW_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvwNonWW.ItemSelectionChanged
        Try
            UpdateListViewDisplay()
        Catch ex As Exception
            le_eh.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' This has the same signature as Popluate, so Popluate can pass itself to Control.Invoke.
    ''' </summary>
    Private Delegate Sub InvokePopluate()

End Class
