' Lets the user edit a custom manual's fixed list of events, where each event pairs an optional
' station device with a runtime in seconds, shown one per row in the ugdEventDelay grid. Assigning
' CustomManual fills the station list from the controller and builds the grid from the events. The
' grid is rebuilt after each add, insert, remove or edit, so row N always matches event N. Adding
' writes the stations picked in lvwStationList, with the CtlMMHHSS1 time, into consecutive events
' starting at mintCurrentEventIndex, which the grid handlers keep on the active row. Runtimes are
' edited by laying a time control over a cell: _rtEvents for one cell after a double-click,
' _ctlMultipleCellsEdit for several Runtimes cells after a right-click, with clicksource telling
' AfterExitEditMode which path ran. OK raises AcceptRetrievedData only when the form was opened
' with ForRetrieve set.
Option Compare Text

Imports IMSCore.CoreFramework
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports Infragistics.Win.UltraWinGrid
Imports GenericCommManager


Public Class frmEditCustomManual

#Region "Declarations"
    ''' <summary>
    ''' Rows bound to the grid; cleared and refilled from the events in each UpdateCustomManualGrid,
    ''' in event order.
    ''' </summary>
    Private mdelayMatrix As New EventDelayMatrix
    ''' <summary>
    ''' Time control laid over a single Runtimes cell while it is edited; its text is parsed in
    ''' AfterExitEditMode.
    ''' </summary>
    Private WithEvents _rtEvents As New ctlMMHHSS
    ''' <summary>
    ''' Zero-based event slot where the next add or insert starts writing.
    ''' </summary>
    Private mintCurrentEventIndex As Int32 = 0
    ''' <summary>
    ''' Backs ForRetrieve; read when the station list is filled to show or hide Cancel, and in
    ''' btnOK_Click to decide RetrieveAccepted.
    ''' </summary>
    Private mblnUpdateData As Boolean
    Private mblnRetrieveAccepted As Boolean
    Private mintValue As Integer
    Private mdecTimeBtnPressed As Decimal

    ''' <summary>
    ''' Raised from btnOK_Click only when ForRetrieve is set, before the posted Close runs.
    ''' </summary>
    Public Event AcceptRetrievedData()
    ''' <summary>
    ''' Time control laid over the last selected Runtimes cell after a right-click; each Change is
    ''' applied to every selected Runtimes cell.
    ''' </summary>
    Private WithEvents _ctlMultipleCellsEdit As New ctlMMHHSS
    Private MyCustomManualEvents() As Integer

    Private mErrorHandler As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("frmEditCustomManual")
    Private MyDev As IMSCore.CoreFramework.CustomManual
    ''' <summary>
    ''' Button reported by the last MouseUp; only a right button there opens the multi-cell editor.
    ''' </summary>
    Private mouseClickedOnGrid As System.Windows.Forms.MouseButtons = System.Windows.Forms.MouseButtons.None
    ''' <summary>
    ''' Button of the last MouseDown, forced to Left by a double-click or to Right by a right-click
    ''' multi-cell edit; AfterExitEditMode applies the single-cell editor text only when this is
    ''' Left or None.
    ''' </summary>
    Private clicksource As System.Windows.Forms.MouseButtons = System.Windows.Forms.MouseButtons.None

    Public Property CustomManual() As IMSCore.CoreFramework.CustomManual
        Get
            Return MyDev
        End Get
        Set(ByVal value As IMSCore.CoreFramework.CustomManual)
            ' The value must not be Nothing, because its Controller is read below. The list and
            ' grid are rebuilt before the time controls get the controller. ForRetrieve must
            ' already be set for the Cancel button to reflect it.
            MyDev = value
            fillStationListView()

            'Also set the newly attach controller to the time-entry control used by 
            'the grid and the in grid edit-control...
            CtlMMHHSS1.Controller = value.Controller
            _rtEvents.Controller = value.Controller
            _ctlMultipleCellsEdit.Controller = value.Controller
        End Set
    End Property

    ''' <summary>
    ''' The manual is taken ByRef but is only assigned to CustomManual, which fills the form, before
    ''' the form is shown modally.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByRef cm As IMSCore.CoreFramework.CustomManual)
        CustomManual = cm

        MyBase.ShowDialog()
    End Sub

#End Region

#Region "Form Methods, Properties, etc..."
    ''' <summary>
    ''' True only after OK on a form opened with ForRetrieve; Cancel, and OK in any other case,
    ''' leave it False.
    ''' </summary>
    Public Property RetrieveAccepted() As Boolean
        Get
            Return mblnRetrieveAccepted
        End Get
        Set(ByVal Value As Boolean)
            mblnRetrieveAccepted = Value
        End Set
    End Property

    ''' <summary>
    ''' Marks the form as opened to accept retrieved data: Cancel is shown, and OK sets
    ''' RetrieveAccepted and raises AcceptRetrievedData.
    ''' </summary>
    Public Property ForRetrieve() As Boolean
        Get
            Return mblnUpdateData
        End Get
        Set(ByVal Value As Boolean)
            mblnUpdateData = Value
        End Set
    End Property
#End Region

#Region "Custom Manual Grid (Methods, events, etc...)"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try

            'Attach the control used to enter new runtimes for custom manual events
            'To the grid in which custom manual events are shows...

            Me.ugdEventDelay.Controls.Add(_rtEvents)
            ' Both overlay editors are children of the grid, so their Location is in grid
            ' coordinates, the same space as the cell rectangles later used to place them.
            Me.ugdEventDelay.Controls.Add(_ctlMultipleCellsEdit)

            'initialize with 5 min for each event...
            Me.CtlMMHHSS1.Time = New TimeSpan(0, 5, 0)
            ' The overlays stay hidden until an edit begins; the default add time above is five
            ' minutes.
            _rtEvents.Visible = False
            _ctlMultipleCellsEdit.Visible = False

        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Methods And Functions related  To CustomManual Grid "

    ''' <summary>
    ''' Rebuilds the rows from the events in collection order and renumbers each event's LocalID
    ''' from 1. A runtime of 0 shows "-----" in both columns, whether or not a station is set.
    ''' Otherwise the row shows the station name, or the localized delay label when there is no
    ''' station, with the runtime as H:MM:SS; for example, 3725 seconds gives 1:02:05.
    ''' </summary>
    Private Sub UpdateCustomManualGrid()
        Try
            Dim strRuntime As String
            mdelayMatrix.Clear()
            Dim intCount As Int32 = 1

            For Each cme As CustomManualEvent In MyDev.CustomManualEvents
                Dim delayCMEvent As New EventDelayItems
                cme.LocalID = intCount
                delayCMEvent.LocalID = cme.LocalID
                If Not cme.StationDevice Is Nothing Then
                    If cme.Runtime = 0 Then
                        delayCMEvent.Events_Delays = "-----"
                        delayCMEvent.Runtimes = "-----"
                    Else
                        delayCMEvent.Events_Delays = cme.StationDevice.Name
                        Dim CmanualEventSpan As TimeSpan = TimeSpan.FromSeconds(cme.Runtime)
                        strRuntime = Format(CmanualEventSpan.Hours, "0") & ":" & Format(CmanualEventSpan.Minutes, "00") & ":" & Format(CmanualEventSpan.Seconds, "00")
                        delayCMEvent.Runtimes = strRuntime
                    End If
                Else
                    If cme.Runtime = 0 Then
                        delayCMEvent.Events_Delays = "-----"
                        delayCMEvent.Runtimes = "-----"
                        cme.StationDevice = Nothing
                    Else
                        delayCMEvent.Events_Delays = I18n.GetString("FRME_DELAY_2205")
                        Dim CmanualEventDelaySpan As TimeSpan = TimeSpan.FromSeconds(cme.Runtime)
                        strRuntime = Format(CmanualEventDelaySpan.Hours, "0") & ":" & Format(CmanualEventDelaySpan.Minutes, "00") & ":" & Format(CmanualEventDelaySpan.Seconds, "00")
                        delayCMEvent.Runtimes = strRuntime
                    End If
                End If
                mdelayMatrix.Add(delayCMEvent)
                intCount += 1
            Next


            ' Rebinding recreates the rows, and InitializeRow then tags each row with the event at
            ' the same index.
            Me.ugdEventDelay.DataSource = mdelayMatrix
            Me.ugdEventDelay.DataBind()
            UpdateNumEventsAndTotalTime()
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Counts only events with a positive runtime but adds every runtime into the total; for
    ''' example, runtimes 300, 0 and 90 give 2 events and 0:06:30.
    ''' </summary>
    Private Sub UpdateNumEventsAndTotalTime()
        Try
            Dim intEventCount As Int32 = 0
            Dim intTotalTime As Int32
            For Each cme As CustomManualEvent In MyDev.CustomManualEvents
                intTotalTime += cme.Runtime
                If Not cme.Runtime <= 0 Then
                    intEventCount += 1
                End If
            Next
            lblNumEvents.Text = String.Format(I18n.GetString("CTLC_0EVENTS_1359"), intEventCount)
            Dim runTimeSpan As TimeSpan = TimeSpan.FromSeconds(intTotalTime)
            lblTotalTime.Text = Format(runTimeSpan.Hours, "0") + ":" + Format(runTimeSpan.Minutes, "00") + _
                                ":" + Format(runTimeSpan.Seconds, "00")
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub


    Private IgnoreRefresh As Boolean
    ''' <summary>
    ''' Lists every station of the controller and, in SSG mode, the SSGs in bold blue. Each item's
    ''' Tag holds its device so Events_SetStationDevice can read it back. It then shows the manual's
    ''' name and cycle-and-soak flag, rebuilds the grid and sets Cancel visibility from ForRetrieve.
    ''' </summary>
    Private Sub fillStationListView()
        Try
            'No custom manual specified
            If MyDev Is Nothing Then
                Exit Sub
            End If

            'IgnoreRefresh is set here to fix earlier issue when the controls were getting updated as a result of
            'changes in the custom manual
            IgnoreRefresh = True
            lvwStationList.Items.Clear()
            Dim dev As IStationDevice
            For Each dev In MyDev.Controller.StationList
                Dim myLVI As New System.Windows.Forms.ListViewItem
                myLVI.Text = dev.Name
                myLVI.Tag = dev

                lvwStationList.Items.Add(myLVI)
            Next

            'Add SSG's - boldfaced
            If MyDev.Controller.ControllerMode = ControllerEmulation.ControllerMode_e.SSG Then
                Dim ssgDev As IStationDevice
                For Each ssgDev In MyDev.Controller.SSGList
                    Dim myLVI As New System.Windows.Forms.ListViewItem
                    myLVI.Text = ssgDev.Name
                    myLVI.Tag = ssgDev
                    ' Only SSGs whose Count is above zero are listed; the cast expects every entry
                    ' of SSGList to be an SSG.
                    If CType(ssgDev, IMSCore.CoreFramework.SSG).Count > 0 Then
                        myLVI.Font = New System.Drawing.Font(Me.Font, I18n.GetFontStyle("FNT_STYLE_BOLD"))
                        myLVI.ForeColor = System.Drawing.Color.Blue
                        lvwStationList.Items.Add(myLVI)
                    End If
                Next
            End If

            'display the custom manual name in the form caption
            lblCMName.Text = String.Format(I18n.GetString("FRME_CUSTOMM_1821"), MyDev.LocalID, Chr(34), Trim(MyDev.Name), Chr(34))
            ' Setting Checked raises CheckedChanged; IgnoreRefresh, set True above and cleared at
            ' the end and in the catch, stops that handler from writing the value back into the
            ' manual.
            If MyDev.UseStationCycleAndSoak Then
                chkStationCycleSoak.Checked = True
            Else
                chkStationCycleSoak.Checked = False
            End If
            'Update events
            UpdateCustomManualGrid()
            If Me.ForRetrieve Then
                btnCancel.Visible = True
            Else
                btnCancel.Visible = False
            End If

            IgnoreRefresh = False
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
            IgnoreRefresh = False
        End Try
    End Sub

    ''' <summary>
    ''' The overlay editors sit at fixed grid coordinates, so they are hidden once the rows scroll
    ''' under them.
    ''' </summary>
    Private Sub ugdEventDelay_AfterRowRegionScroll(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowScrollRegionEventArgs) Handles ugdEventDelay.AfterRowRegionScroll

        Try
            _rtEvents.Visible = False
            _ctlMultipleCellsEdit.Visible = False
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the edit as left-button so AfterExitEditMode applies it, then starts editing the
    ''' active cell, which BeforeEnterEditMode turns into the _rtEvents overlay.
    ''' </summary>
    Private Sub ugdEventDelay_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles ugdEventDelay.DoubleClick
        Try
            clicksource = System.Windows.Forms.MouseButtons.Left
            ugdEventDelay.PerformAction(UltraGridAction.EnterEditMode)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Skips layouts with no columns and drops unbound columns when nothing is bound. It allows
    ''' extended selection of cells and rows but not of columns, and orders the columns as #, event
    ''' and runtime with localized headers.
    ''' </summary>
    Private Sub ugdEventDelay_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugdEventDelay.InitializeLayout

        Try
            If ugdEventDelay.DisplayLayout.Bands(0).Columns.Count = 0 Then Exit Sub

            If ugdEventDelay.DataSource Is Nothing Then
                ugdEventDelay.DisplayLayout.Bands(0).Columns.ClearUnbound()
                Exit Sub
            End If

            ugdEventDelay.DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn

            e.Layout.Override.CellClickAction = CellClickAction.CellSelect
            e.Layout.Override.SelectTypeCell = SelectType.Extended
            e.Layout.Override.SelectTypeCol = SelectType.None
            e.Layout.Override.SelectTypeRow = SelectType.Extended

            e.Layout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True

            ugdEventDelay.DisplayLayout.Bands(0).Columns("LocalID").Header.VisiblePosition = 1
            ugdEventDelay.DisplayLayout.Bands(0).Columns("LocalID").Header.Caption = "#"

            ugdEventDelay.DisplayLayout.Bands(0).Columns("Events_Delays").Header.VisiblePosition = 2
            ugdEventDelay.DisplayLayout.Bands(0).Columns("Events_Delays").Header.Caption = I18n.GetString("FRME_EVENTS_1819")

            ugdEventDelay.DisplayLayout.Bands(0).Columns("Runtimes").Header.VisiblePosition = 3
            ugdEventDelay.DisplayLayout.Bands(0).Columns("Runtimes").Header.Caption = I18n.GetString("CTLE_RUNTIME_1372")

        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the devices tagged on the selected station items, in list order, skipping untagged
    ''' items; it returns Nothing if an error is handled.
    ''' </summary>
    Private Function Events_SetStationDevice() As IMSCore.CoreFramework.StationDevices
        Try
            Dim stnDevArray As New IMSCore.CoreFramework.StationDevices
            Dim item As ListViewItem
            For Each item In lvwStationList.SelectedItems
                If Not item.Tag Is Nothing Then
                    stnDevArray.add(item.Tag)
                End If
            Next
            Return stnDevArray
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Writes one selected station per event slot, starting at mintCurrentEventIndex, each with the
    ''' CtlMMHHSS1 time in seconds, and stops at the first slot that is Nothing. With index 2 and
    ''' three stations, events 2, 3 and 4 are overwritten; nothing is appended to the collection.
    ''' </summary>
    Private Sub Add_Events_ToCustomManual(ByVal stnDev As IMSCore.CoreFramework.StationDevices)
        Try
            If stnDev Is Nothing Then Exit Sub
            Dim tmpPosition As Int32 = mintCurrentEventIndex
            Dim cme As CustomManualEvent
            Dim cmstn As IStationDevice
            For Each cmstn In stnDev
                cme = MyDev.CustomManualEvents(tmpPosition)
                If cme Is Nothing Then Exit For
                cme.StationDevice = cmstn
                cme.Runtime = CtlMMHHSS1.Time.TotalSeconds
                MyDev.DataStatus = DataStatus_e.Changed
                tmpPosition += 1
            Next
            ' btnAddEvent_click restores mintCurrentEventIndex right after this call, so this sum
            ' does not carry over.
            mintCurrentEventIndex += tmpPosition
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns how far the active row should move. That is 0 when the add time is zero (after a
    ''' message) or no station is selected, the selected station count on an add, and 1 on an
    ''' insert. An insert turns the event at mintCurrentEventIndex into a delay with no station and
    ''' the CtlMMHHSS1 time. It returns 0 if an error is handled.
    ''' </summary>
    Private Function ugdEventDelay_AddStationDeviceAtLine(Optional ByVal insert As Boolean = False) As Int32
        Try
            If CtlMMHHSS1.Time = TimeSpan.FromMinutes(0) Then
                MessageBox.Show(I18n.GetString("FRME_MAKESUR_1822"), I18n.GetString("FRME_ADDCUST_1823"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return 0
            End If

            Dim retVal As Int32
            If Not insert Then
                Dim stn As IMSCore.CoreFramework.StationDevices = Events_SetStationDevice()
                ' With no selected stations nothing changes and the grid is not rebuilt.
                If Not stn Is Nothing AndAlso stn.Count > 0 Then
                    Add_Events_ToCustomManual(stn)
                Else
                    Return 0
                End If
                retVal = stn.Count
            Else
                Dim cme As CustomManualEvent
                Dim posn As Int32 = mintCurrentEventIndex
                cme = MyDev.CustomManualEvents(posn)
                If Not cme Is Nothing Then
                    If CtlMMHHSS1.Time.TotalSeconds > 0 Then
                        cme.Runtime = CtlMMHHSS1.Time.TotalSeconds
                        cme.StationDevice = Nothing
                        MyDev.DataStatus = DataStatus_e.Changed
                    End If
                End If
                retVal = 1
            End If
            UpdateCustomManualGrid()
            Return retVal
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Operators get a warning and no change. Otherwise the stations are added at the current slot,
    ''' the slot index is restored, and the row just past the added events is activated; for
    ''' example, slot 2 plus 3 stations activates row 5. When that row does not exist, the first row
    ''' is activated and the slot is reset to 0.
    ''' </summary>
    Private Sub btnAddEvent_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddEvent.Click
        Dim cNewPos As Int32
        Try
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.UserType = GenericCommManager.mdlApplicationFeatures.EnumUserType.Operator Then
                MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            Dim tmpCurPostion As Int32 = mintCurrentEventIndex
            cNewPos = ugdEventDelay_AddStationDeviceAtLine()
            mintCurrentEventIndex = tmpCurPostion
            Try
                ugdEventDelay.ActiveRow = ugdEventDelay.Rows(mintCurrentEventIndex + cNewPos)
            Catch ex As Exception
                ugdEventDelay.ActiveRow = ugdEventDelay.Rows(0)
                mintCurrentEventIndex = 0
            End Try
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Walking from the last index to the first, calls ResetEventType on every event whose row is
    ''' selected or whose Runtimes cell is selected. This relies on row N matching event N, which
    ''' UpdateCustomManualGrid keeps. No event is taken out of the collection here.
    ''' </summary>
    Private Sub ugdEventDelay_RemoveStationDeviceAtLine()

        Try
            If MyDev.CustomManualEvents.Count > 0 Then
                Dim cme As CustomManualEvent

                Dim cnt As Int32
                For cnt = MyDev.CustomManualEvents.Count - 1 To 0 Step -1
                    cme = MyDev.CustomManualEvents(cnt)

                    If Me.ugdEventDelay.Rows(cnt).Selected Then
                        cme.ResetEventType()
                        MyDev.DataStatus = DataStatus_e.Changed
                        'when deleting a station device...delete the events.
                    ElseIf ugdEventDelay.Rows(cnt).Cells("Runtimes").Selected Then
                        cme.ResetEventType()
                        MyDev.DataStatus = DataStatus_e.Changed
                        'when deleting a cycle and soak...delete the events.

                    End If

                Next

            End If

            UpdateCustomManualGrid()

        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same operator check as adding; the reset acts on whatever is selected in the grid.
    ''' </summary>
    Private Sub btnRemoveEvent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveEvent.Click
        Try
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.UserType = GenericCommManager.mdlApplicationFeatures.EnumUserType.Operator Then
                MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ugdEventDelay_RemoveStationDeviceAtLine()
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the event at the current slot into a delay and moves the slot past it; for example,
    ''' slot 2 makes event 2 a delay and activates row 3. When the time is zero nothing changes and
    ''' the slot stays, but the next row is still activated.
    ''' </summary>
    Private Sub btnInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsertDelay.Click
        Try
            If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.UserType = GenericCommManager.mdlApplicationFeatures.EnumUserType.Operator Then
                MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            Dim cNewPos As Int32

            Dim tmpCurPosn As Int32 = mintCurrentEventIndex
            cNewPos = ugdEventDelay_AddStationDeviceAtLine(insert:=True)
            mintCurrentEventIndex = tmpCurPosn + cNewPos
            Try
                ugdEventDelay.ActiveRow = ugdEventDelay.Rows(tmpCurPosn + 1)
            Catch ex As Exception
                ugdEventDelay.ActiveRow = ugdEventDelay.Rows(0)
                mintCurrentEventIndex = 0
            End Try
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only runtime cells not showing "-----" may be edited. The event and # columns are cancelled
    ''' silently, and a "-----" cell is cancelled with a message. Otherwise _rtEvents is laid over
    ''' the cell's inner rectangle, one pixel narrower, holding the cell's text. The slot index
    ''' follows the row even when the edit is cancelled.
    ''' </summary>
    Private Sub ugdEventDelay_BeforeEnterEditMode(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ugdEventDelay.BeforeEnterEditMode
        Try
            Dim objtmpUIElement As Infragistics.Win.UIElement
            objtmpUIElement = ugdEventDelay.ActiveCell.GetUIElement
            'Update the current event index to the current active row
            mintCurrentEventIndex = CType(sender, UltraGrid).ActiveRow.Index
            If ugdEventDelay.ActiveCell.Column.Key.ToLower = "events_delays" Then
                e.Cancel = True
                Exit Sub
            ElseIf ugdEventDelay.ActiveCell.Column.Key = "LocalID" Then
                e.Cancel = True
                Exit Sub
            ElseIf String.Compare(CStr(ugdEventDelay.ActiveCell.Value), "-----", True) = 0 Then
                MessageBox.Show(I18n.GetString("FRME_PLEASEA_1824"), I18n.GetString("FRME_EDITCEL_1825"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
                Exit Sub
            End If
            _rtEvents.Location = New Drawing.Point(objtmpUIElement.RectInsideBorders.Left, objtmpUIElement.RectInsideBorders.Top)
            _rtEvents.Width = objtmpUIElement.RectInsideBorders.Width - 1
            _rtEvents.Height = objtmpUIElement.RectInsideBorders.Height
            _rtEvents.BringToFront()
            _rtEvents.Text = CStr(ugdEventDelay.ActiveCell.Value)
            _rtEvents.Visible = True

        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the _rtEvents text only after a left click or no recorded click, so a right-click
    ''' multi-cell edit is not applied a second time here. "-----" clears the event's runtime and
    ''' station. Text with colons is read as H:M:S or H:M, and text without colons as whole minutes,
    ''' sign dropped and capped at 360. The cell gets H:MM:SS, the event gets seconds, and the grid
    ''' is rebuilt.
    ''' </summary>
    Private Sub ugdEventDelay_AfterExitEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugdEventDelay.AfterExitEditMode
        Dim intRuntime As Integer
        Dim strRunTime As String
        Try
            _rtEvents.Visible = False
            _ctlMultipleCellsEdit.Visible = False
            If clicksource = System.Windows.Forms.MouseButtons.Left Or clicksource = System.Windows.Forms.MouseButtons.None Then

                'Check if the user has selected none for this runtime entry...
                If String.Compare(_rtEvents.Text, "-----", True) = 0 Then
                    ugdEventDelay.ActiveCell.Value = _rtEvents.Text
                    MyDev.CustomManualEvents(ugdEventDelay.ActiveCell.Row.Index).Runtime = 0
                    MyDev.CustomManualEvents(ugdEventDelay.ActiveCell.Row.Index).StationDevice = Nothing
                    MyDev.DataStatus = DataStatus_e.Changed
                    UpdateCustomManualGrid()
                    Exit Sub
                End If
                If InStr(_rtEvents.Text, ":", CompareMethod.Text) > 0 Then
                    Dim strtime As String() = Split(_rtEvents.Text, ":", , CompareMethod.Text)
                    Select Case strtime.Length
                        Case 3
                            ' For example, "1:02:05" gives 3600 + 120 + 5 = 3725 seconds, shown as
                            ' 1:02:05.
                            intRuntime = (Val(strtime(0)) * 3600) + (Val(strtime(1)) * 60) + Val(strtime(2))
                        Case 2
                            ' Two parts are hours and minutes, so "1:30" is 5400 seconds, not 90.
                            intRuntime = (Val(strtime(0)) * 3600) + (Val(strtime(1)) * 60)
                        Case 1
                            intRuntime = Val(strtime(0)) * 60
                        Case Else
                            intRuntime = Math.Abs(Val(_rtEvents.Text))
                            If intRuntime > 360 Then
                                intRuntime = 360
                            End If
                    End Select
                    Dim runTime As TimeSpan = TimeSpan.FromSeconds(intRuntime)

                    strRunTime = String.Format("{0:0}:{1:0#}:{2:0#}", runTime.Hours, runTime.Minutes, runTime.Seconds)
                    ugdEventDelay.ActiveCell.Value = strRunTime
                    If intRuntime = 0 Then
                        MyDev.CustomManualEvents(ugdEventDelay.ActiveCell.Row.Index).Runtime = intRuntime
                    Else
                        MyDev.CustomManualEvents(ugdEventDelay.ActiveCell.Row.Index).Runtime = runTime.TotalSeconds
                    End If
                    MyDev.DataStatus = DataStatus_e.Changed
                    UpdateCustomManualGrid()
                Else
                    ' Val reads the leading number, so "45" is 45 minutes (0:45:00), "400" is
                    ' capped to 360 (6:00:00), and text with no leading number gives 0:00:00.
                    intRuntime = Math.Abs(Val(_rtEvents.Text))
                    If intRuntime > 360 Then
                        intRuntime = 360
                    End If
                    Dim runTime As TimeSpan = TimeSpan.FromMinutes(intRuntime)

                    strRunTime = String.Format("{0:0}:{1:0#}:{2:0#}", runTime.Hours, runTime.Minutes, runTime.Seconds)
                    ugdEventDelay.ActiveCell.Value = strRunTime
                    MyDev.CustomManualEvents(ugdEventDelay.ActiveCell.Row.Index).Runtime = runTime.TotalSeconds

                    MyDev.DataStatus = DataStatus_e.Changed

                    UpdateCustomManualGrid()
                End If
            End If
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' RetrieveAccepted mirrors ForRetrieve. Close is posted with BeginInvoke, so it runs only
    ''' after this handler returns, and AcceptRetrievedData is raised in Finally while the form is
    ''' still open. An error while posting is ignored, and the Finally still runs.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try
            If Me.ForRetrieve Then
                RetrieveAccepted = True
            Else
                RetrieveAccepted = False
            End If
            Me.BeginInvoke(New closeform(AddressOf Me.Close))
        Catch ex As Exception

        Finally
            If RetrieveAccepted Then
                RaiseEvent AcceptRetrievedData()
            End If


        End Try

    End Sub

    ''' <summary>
    ''' Writes the checkbox into the manual only for user changes, not while fillStationListView
    ''' loads it.
    ''' </summary>
    Private Sub ChkStationCycleSoak_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStationCycleSoak.CheckedChanged
        Try
            If IgnoreRefresh Then
                Exit Sub
            End If
            MyDev.UseStationCycleAndSoak = chkStationCycleSoak.Checked
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and AfterSelectChange keep mintCurrentEventIndex on the active row, so the next
    ''' add or insert starts there.
    ''' </summary>
    Private Sub ugdEventDelay_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ugdEventDelay.AfterRowActivate
        Try
            mintCurrentEventIndex = CType(sender, UltraGrid).ActiveRow.Index
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ugdEventDelay_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles ugdEventDelay.AfterSelectChange
        Try
            mintCurrentEventIndex = CType(sender, UltraGrid).ActiveRow.Index
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Delete key runs the same reset of selected rows and Runtimes cells as the Remove button.
    ''' </summary>
    Private Sub ugdEventGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugdEventDelay.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                ugdEventDelay_RemoveStationDeviceAtLine()
            End If
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Closes with RetrieveAccepted False and raises no event.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            mblnRetrieveAccepted = False
            Me.Close()
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Reparses the control's text into its Time; unparsable text becomes zero, which makes an add
    ''' or insert stop with a message.
    ''' </summary>
    Private Sub CtlMMHHSS1_Change(ByVal Time As String) Handles CtlMMHHSS1.Change
        Try
            Dim tspan As TimeSpan
            If Not TimeSpan.TryParse(Time, tspan) Then
                tspan = New TimeSpan(0, 0, 0)
            End If
            CtlMMHHSS1.Time = tspan
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub _rtEvents_Change(ByVal Time As String) Handles _rtEvents.Change
        Try

        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns whether all selected cells share one column and sets key to the first selected
    ''' cell's column key. For example, two Runtimes cells give True and "Runtimes", while a
    ''' Runtimes cell and an Events_Delays cell give False. With no selection, key is empty and the
    ''' result is True. It returns False if an error is handled.
    ''' </summary>
    Private Function OnlyOneColumnIsSelected(ByRef key As String) As Boolean
        Try
            Dim retVal As Boolean = True
            key = ""
            If Me.ugdEventDelay.Selected.Cells.Count > 0 Then
                Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell
                For Each cell In Me.ugdEventDelay.Selected.Cells
                    If key.Length = 0 Then
                        key = cell.Column.Key
                    Else
                        If key <> cell.Column.Key Then
                            retVal = False
                            Exit For
                        End If
                    End If
                Next
            End If
            Return retVal
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Tidies the selection after each click. It activates the last selected cell when none is
    ''' active, and when cells span several columns it drops every cell outside Runtimes. Row
    ''' selection is then cleared so only cells stay selected. A right click on cells of one column
    ''' then opens _ctlMultipleCellsEdit over the last selected cell, if that is a Runtimes cell not
    ''' showing "-----".
    ''' </summary>
    Private Sub ugdEventDelay_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ugdEventDelay.MouseUp
        Try
            'store mouse click type...used in ugdEventDelay_AfterExitEditMode
            'to determine if any action needs to be taken...When left mouse
            'is clicked
            mouseClickedOnGrid = e.Button
            Dim indx As Int32
            If Me.ugdEventDelay.Selected.Cells.Count > 0 Then
                If Me.ugdEventDelay.ActiveCell Is Nothing Then
                    indx = Me.ugdEventDelay.Selected.Cells.Count - 1
                    ugdEventDelay.ActiveCell = ugdEventDelay.Selected.Cells(indx)
                End If
            Else
                If ugdEventDelay.ActiveCell Is Nothing Then
                    Exit Sub
                End If
            End If


            ' Replaced by OnlyOneColumnIsSelected with the column of the first selected cell.
            Dim selectedCellKey As String = ugdEventDelay.ActiveCell.Column.Key
            'Another check to see if just one column has been selected. If only one column is selected
            'but more than one cell, toggle the last selected cell and any other cell selected earlier 
            'in that column
            Dim allSameColumn As Boolean = OnlyOneColumnIsSelected(selectedCellKey)
            Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell
            If Not allSameColumn Then
                Dim cnt As Int32
                Dim cellNotRunTimes As Boolean

                For cnt = ugdEventDelay.Selected.Cells.Count - 1 To 0 Step -1
                    cell = ugdEventDelay.Selected.Cells(cnt)
                    If cell.Column.Key <> "Runtimes" Then
                        cell.Selected = False
                        cellNotRunTimes = True
                    End If
                Next
                If cellNotRunTimes Then
                    ' Activates the last cell still selected once the other columns have been
                    ' dropped.
                    ugdEventDelay.Selected.Cells(ugdEventDelay.Selected.Cells.Count - 1).Activate()
                End If
            End If

            Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
            Dim rowIndex As Integer
            For rowIndex = Me.ugdEventDelay.Selected.Rows.Count - 1 To 0 Step -1
                row = Me.ugdEventDelay.Selected.Rows(rowIndex)
                row.Selected = False
            Next
            Dim cellIndex As Int32
            If ugdEventDelay.Selected.Cells.Count > 0 Then
                If allSameColumn Then
                    If mouseClickedOnGrid = System.Windows.Forms.MouseButtons.Right Then
                        'store mouse click type...used in ugdEventDelay_AfterExitEditMode
                        'to determine if any action needs to be taken...When right mouse
                        'is clicked
                        clicksource = mouseClickedOnGrid

                        cellIndex = Me.ugdEventDelay.Selected.Cells.Count - 1
                        ugdEventDelay.Selected.Cells(cellIndex).Activated = True
                        Dim tmpCellUIElement As Infragistics.Win.UIElement
                        tmpCellUIElement = ugdEventDelay.ActiveCell.GetUIElement
                        If tmpCellUIElement Is Nothing Then
                            Exit Sub
                        End If
                        If Me.ugdEventDelay.ActiveCell.Value = "-----" Then
                            Exit Sub
                        End If
                        Select Case selectedCellKey
                            Case "Runtimes"
                                _ctlMultipleCellsEdit.Location = New Point(tmpCellUIElement.RectInsideBorders.Left, tmpCellUIElement.RectInsideBorders.Top)
                                _ctlMultipleCellsEdit.Width = tmpCellUIElement.RectInsideBorders.Width
                                _ctlMultipleCellsEdit.Height = tmpCellUIElement.RectInsideBorders.Height
                                _ctlMultipleCellsEdit.Text = CStr(Me.ugdEventDelay.ActiveCell.Value)
                                _ctlMultipleCellsEdit.BringToFront()
                                _ctlMultipleCellsEdit.Visible = True
                        End Select

                    End If
                End If
            End If
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before MouseUp and DoubleClick; DoubleClick then forces Left, and a right-click edit in
    ''' MouseUp sets Right again.
    ''' </summary>
    Private Sub ugdEventDelay_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ugdEventDelay.MouseDown
        Try
            'store mouse click type...used in ugdEventDelay_AfterExitEditMode
            'to determine if any action needs to be taken...When left mouse
            'is clicked
            clicksource = e.Button
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "Methods and functions for entering times in multiple cells"

    ''' <summary>
    ''' Acts only when the active cell is in Runtimes. The given seconds are written to every
    ''' selected cell whose row is tagged with an event and does not show "-----" under
    ''' Events_Delays, as the cell text through CvtIntToTime and as the event's Runtime. The row
    ''' tags come from InitializeRow.
    ''' </summary>
    Private Sub EditMultipleSelectedRuntimeCells(ByVal intRunTime As Int32)
        Try
            If Not ugdEventDelay.ActiveCell Is Nothing Then
                If Not ugdEventDelay.ActiveCell.Column.Key Is Nothing Then
                    Dim selectedCellKey As String = ugdEventDelay.ActiveCell.Column.Key
                    Select Case selectedCellKey
                        Case "Runtimes"
                            Dim cms As CustomManualEvent
                            Dim cell As UltraGridCell
                            For Each cell In ugdEventDelay.Selected.Cells
                                cms = CType(cell.Row.Tag, CustomManualEvent)
                                If Not cms Is Nothing AndAlso cell.Row.Cells("Events_Delays").Value <> "-----" Then
                                    cell.Value = _ctlMultipleCellsEdit.CvtIntToTime(intRunTime)
                                    cms.Runtime = intRunTime
                                    MyDev.DataStatus = DataStatus_e.Changed
                                End If
                            Next
                    End Select
                End If
            End If
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Converts the overlay text to seconds with CvtTimeToInt and applies it to all selected
    ''' runtime cells on every change; nothing happens before a manual is assigned.
    ''' </summary>
    Private Sub _ctlMultipleCellsEdit_Change(ByVal Value As String) Handles _ctlMultipleCellsEdit.Change
        Try
            If Not CustomManual Is Nothing Then
                mintValue = _ctlMultipleCellsEdit.CvtTimeToInt(Value)
                mdecTimeBtnPressed = mintValue
                EditMultipleSelectedRuntimeCells(mintValue)
            End If
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Tags each row with the event at the same index, which EditMultipleSelectedRuntimeCells
    ''' reads; this holds because the bound rows are built in event order.
    ''' </summary>
    Private Sub ugdEventDelay_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles ugdEventDelay.InitializeRow
        Try
            e.Row.Tag = CustomManual.CustomManualEvents(e.Row.Index)
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmEditCustomManual_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Try
            Me.ResetControlExceptOKButtonEnabledProperty()
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Hides both overlay editors; it runs when the form is shown and before any cell activates, so
    ''' an overlay never stays over a cell it was not opened for.
    ''' </summary>
    Private Sub ResetControlExceptOKButtonEnabledProperty()
        Try
            Me._ctlMultipleCellsEdit.Visible = False
            Me._rtEvents.Visible = False
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ugdEventDelay_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles ugdEventDelay.BeforeCellActivate
        Try
            Me.ResetControlExceptOKButtonEnabledProperty()
        Catch ex As Exception
            mErrorHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Signature of the Close call that btnOK_Click posts with BeginInvoke.
    ''' </summary>
    Private Delegate Sub closeform()

End Class
