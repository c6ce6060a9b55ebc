Imports System.ComponentModel
Imports System.Windows.Forms
Imports IMSCore.CoreFramework
Imports GenericCommManager.mdlApplicationFeatures
Imports AccServerCore.ACCFlashing
Imports DraraRen

Public Class ctlProgramming
    ' This is the container for the Runtimes grid and the Program summary.
    Dim exHandler As New L337Toolkit.UnexpectedExceptionHandler("ctlProgramming")

    Private Delegate Sub RefreshProgramSlotDelegate()
    Private Delegate Sub RefreshProgramSlotStatesDelegate()
    Private Delegate Sub RefreshGuiDelegate()
    Private Delegate Sub ControllerDelegate(ByVal value As ControllerBase)
    Delegate Sub UpdateRTGrid()

#Region "Local Variables"
    ''' <summary>
    ''' Being WithEvents, reassigning _ctrl moves the RefreshGui handler to the new controller; the
    ''' old controller stops refreshing this view.
    ''' </summary>
    Private WithEvents _ctrl As ControllerBase
    Private WithEvents ctlTimeEntry As New RenvaVio.ctlMMHHSS
    Private WithEvents ctlCycleSoak As New RenvaVio.ctlCycleSoakEditor
    ''' <summary>
    ''' Default matches the designer slot width of 91.
    ''' </summary>
    Private objSlotWidth As Short = 91
    Private mobjStartTimeIndexNotifier As New SuperThing
    ''' <summary>
    ''' Upper bound 5 gives six slots, matching the six designer columns and the maximum program
    ''' count this control can lay out.
    ''' </summary>
    Private marrProgSlots(5) As RenvaVio.ctlProgramSlot
#End Region

#Region "Event Declarations"
    Public Event PostStatus(ByVal status As GenericCommManager.mdlDeclarations.GuiStatus)
    Public Event RunProgram(ByVal prog As ProgramBase, ByVal pt As Drawing.Point)
    Public Event ETModeChanged(ByVal sender As Object)
#End Region

#Region "Constants"
    Private Const mdlETSlotHeight As Integer = 291
    Private Const mdlSlotHeight As Integer = 189
#End Region

#Region "Methods"
    Private Sub initArray()
        Try
            ' CheckForIllegalCrossThreadCalls is a shared static on Control, so this turns the
            ' cross-thread check off for every control in the process, not just this one.
            Control.CheckForIllegalCrossThreadCalls = False


            marrProgSlots(0) = Me.ctlSlot1
            marrProgSlots(1) = Me.ctlSlot2
            marrProgSlots(2) = Me.ctlSlot3
            marrProgSlots(3) = Me.ctlSlot4
            marrProgSlots(4) = Me.ctlSlot5
            marrProgSlots(5) = Me.ctlSlot6

            ' Permanent time editing controls for programming.
            Me.ctlTimeEntry.Visible = False
            Me.ctlCycleSoak.Visible = False

            ' Overrides the designer value, which is False.
            CtlRuntimes1.ShowCycleAndSoak = True
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#Region "Properties"
    Public Property Controller() As ControllerBase
        ' This sets the membervariables which create the grid and slots
        Get
            Controller = _ctrl
        End Get
        Set(ByVal value As ControllerBase)
            _ctrl = value
            ' Set up the containers for Programming and RT grid.
            Try
                SetControllerSlot(value)
            Catch ex As Exception
                exHandler.HandleException(ex, True)
            End Try
        End Set
    End Property
#End Region

#Region "Program Summary Slot and RuntimeslCurrent_Cell"
    ''' <summary>
    ''' Its Catch rethrows, so any exception from summary, grid or emulator setup reaches the
    ''' setter's own handler, which logs it.
    ''' </summary>
    Private Sub SetControllerSlot(ByVal value As ControllerBase)
        Try
            If Me.InvokeRequired Then
                Dim d As New ControllerDelegate(AddressOf SetControllerSlot)
                ' Invoke is synchronous, so the calling thread waits until the UI thread has
                ' finished the update.
                Me.Invoke(d, New Object() {value})
            Else
                ' Set the summary tab.
                Me.CtlProgramSummary1.Controller = value

                Me.ctlCycleSoak.Controller = value


                ' Only show the program name for ET models.
                If TypeOf value Is ACCController Then
                    Me.lblProgramName.Visible = True
                Else
                    Me.lblProgramName.Visible = False
                End If

                ' Set the runtimes grid.
                Me.CtlRuntimes1.SetControllerRef(value)
                ' Off the Home screen and the programming screen's scheduling tab the slots are
                ' not filled until a later Populate call.
                If ApplicationFeaturesManager.ApplicationScreen = GenericCommManager.mdlDeclarations.ApplicationScreen_e.Home OrElse _
                   (ApplicationFeaturesManager.ApplicationScreen = GenericCommManager.mdlDeclarations.ApplicationScreen_e.Programming AndAlso _
                    ApplicationFeaturesManager.ApplicationSubScreen = GenericCommManager.mdlDeclarations.ApplicationSubScreen_e.Scheduling) Then
                    Me.Populate(PopulateOptions_e.All)
                End If

                ' This is a new controller which has never run its comm emulator
                ' so go run it right now.
                If value IsNot Nothing AndAlso value.HasRunEmulator = False Then
                    ' The setter assigns _ctrl before calling here, so on the direct path _ctrl is
                    ' the same object as value.
                    _ctrl.RunEmulator(True)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub RefreshProgramSlot()
        Try
            If Me.InvokeRequired Then
                Dim d As New RefreshProgramSlotDelegate(AddressOf RefreshProgramSlot)
                Me.Invoke(d)
            Else
                For Each x As ctlProgramSlot In marrProgSlots
                    x.UpdateProgramAndScheduleStarts()
                Next
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub


    Public Sub RefreshRuntimesGrid()
        Try
            If Me.InvokeRequired Then
                Dim d As New UpdateRTGrid(AddressOf RefreshRuntimesGrid)
                Me.Invoke(d)
            Else
                CtlRuntimes1.Populate()
                ' RefreshGui also reassigns each slot's Program and resets the start-time
                ' scroller, so this is a full redraw, not a grid-only one.
                RefreshGui()
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub RefreshProgramSummary()
        Try
            Me.CtlProgramSummary1.Refresh()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RefreshProgramSlotStates()
        Try
            If Me.InvokeRequired Then
                Dim d As New RefreshProgramSlotStatesDelegate(AddressOf RefreshProgramSlotStates)
                Me.Invoke(d)
            Else
                Dim intStartProgramLoopNdx As Integer

                If _ctrl Is Nothing Then Exit Sub
                If _ctrl.ProgramsList.Count = 0 Then Exit Sub

                ' Same slot assignment and placement as RefreshGui, without touching heights, the
                ' scroller or visibility.
                For intStartProgramLoopNdx = 0 To _ctrl.ProgramsList.Count - 1
                    marrProgSlots(intStartProgramLoopNdx).Program = _ctrl.ProgramsList(intStartProgramLoopNdx)

                    Select Case intStartProgramLoopNdx
                        Case 0
                            ctlSlot1.Left = panLeft.Width
                        Case 1
                            ctlSlot2.Left = panLeft.Width + Me.SlotWidth

                        Case 2
                            ctlSlot3.Left = panLeft.Width + (Me.SlotWidth * 2)
                        Case 3
                            ctlSlot4.Left = panLeft.Width + (Me.SlotWidth * 3)
                        Case 4
                            ctlSlot5.Left = panLeft.Width + (Me.SlotWidth * 4)
                        Case 5
                            ctlSlot6.Left = panLeft.Width + (Me.SlotWidth * 5)
                        Case Else
                    End Select
                Next
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RefreshGui()
        ' Used to get one place for forcing the rt grid and summary tab to update
        ' their visual data.

        Try
            If Me.InvokeRequired Then
                Dim M As New RefreshGuiDelegate(AddressOf RefreshGui)
                Me.Invoke(M)
            Else
                If _ctrl Is Nothing Then Exit Sub

                ' force the time entry control to refersh
                Me.ctlTimeEntry.Controller = _ctrl
                Me.SuspendLayout()

                ' Set the slot controls.
                If _ctrl.ProgramsList.Count = 0 Then Exit Sub

                Dim intStartProgramLoopNdx As Integer

                For intStartProgramLoopNdx = 0 To _ctrl.ProgramsList.Count - 1
                    ' marrProgSlots has six entries (indexes 0 to 5), so a ProgramsList longer
                    ' than six raises IndexOutOfRange here and the remaining layout work is
                    ' skipped.
                    marrProgSlots(intStartProgramLoopNdx).Program = _ctrl.ProgramsList(intStartProgramLoopNdx)

                    Select Case intStartProgramLoopNdx
                        Case 0
                            ' Slot n sits at panLeft.Width + SlotWidth * (n - 1). With the
                            ' defaults 107 and 91, slot 3 lands at 107 + 182 = 289, which matches
                            ' the designer layout.
                            ctlSlot1.Left = panLeft.Width
                        Case 1
                            ctlSlot2.Left = panLeft.Width + Me.SlotWidth

                        Case 2
                            ctlSlot3.Left = panLeft.Width + (Me.SlotWidth * 2)
                        Case 3
                            ctlSlot4.Left = panLeft.Width + (Me.SlotWidth * 3)
                        Case 4
                            ctlSlot5.Left = panLeft.Width + (Me.SlotWidth * 4)
                        Case 5
                            ctlSlot6.Left = panLeft.Width + (Me.SlotWidth * 5)
                        Case Else
                    End Select
                Next


                ' Set up the start time list box.
                Me.scrStartTimeScroll.Minimum = 0
                ' The scroller range comes from program 0 only, so every program is assumed to
                ' have the same MaxTimes. The range is zero based; a MaxTimes of 4 gives 0 to 3.
                Me.scrStartTimeScroll.Maximum = _ctrl.ProgramsList(0).ProgramStartTimes.MaxTimes - 1
                ' Every full refresh moves the start-time view back to the first start time.
                Me.scrStartTimeScroll.Value = 0

                ' For ET models, expand the program slots to show more fields.
                If TypeOf _ctrl Is ACCController Then
                    ' These heights are only defaults. NuOfSlotsSettings runs next and lowers
                    ' panTop when ET is off, so it has to stay after this block.
                    Me.lblPgmSeasonAdjust.Visible = True
                    Me.lblStackOverlapMode.Visible = True
                    Me.panTop.Height = mdlETSlotHeight
                    Me.scrStartTimeScroll.Top = Me.lblStartTime.Top
                    Me.scrStartTimeScroll.Height = 69
                Else
                    Me.lblPgmSeasonAdjust.Visible = False
                    Me.lblStackOverlapMode.Visible = False
                    Me.panTop.Height = 189
                    Me.scrStartTimeScroll.Top = Me.lblStartTime.Top
                    Me.scrStartTimeScroll.Height = 69

                End If
                ' Adjust the nu of slots visible
                NuOfSlotsSettings()
                Try
                    SetSlotWithOrder()
                    ' Puts the scroller just right of the last used slot. With four programs that
                    ' is 380 + 91 = 471. It has its own Try so a failure here still lets the grid
                    ' repopulate.
                    Me.scrStartTimeScroll.Left = Me.marrProgSlots(_ctrl.ProgramsList.Count - 1).Left + Me.marrProgSlots(_ctrl.ProgramsList.Count - 1).Width
                Catch ex As Exception
                    exHandler.HandleException(ex, True)
                End Try
                CtlRuntimes1.Populate()
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        Finally
            Me.ResumeLayout()
        End Try
    End Sub

    Private Sub NuOfSlotsSettings()
        'set the show and hide status of the slots
        Try
            If TypeOf _ctrl Is IMSCore.CoreFramework.ACCController Then

                If ApplicationFeaturesManager.ETEnabled = True Then
                    Me.lblET.Visible = True
                Else
                    ' 291 minus the 20 pixel lblET row gives 271; the labels below are chained
                    ' straight under lblEndTime to close the gap lblET leaves.
                    Me.panTop.Height = 271
                    Me.lblET.Visible = False
                    Me.lblPgmSeasonAdjust.Top = Me.lblEndTime.Top + Me.lblEndTime.Height
                    Me.lblStackOverlapMode.Top = Me.lblPgmSeasonAdjust.Top + Me.lblPgmSeasonAdjust.Height
                    Me.lblBlank.Top = Me.lblStackOverlapMode.Top + Me.lblStackOverlapMode.Height
                    Me.lblStationDelay.Top = Me.lblBlank.Top + Me.lblBlank.Height
                End If
            Else
                If ApplicationFeaturesManager.ETEnabled = True Then
                Else
                    ' 189 minus the 20 pixel lblET row gives 169.
                    Me.panTop.Height = 169
                    Me.lblET.Visible = False

                End If
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Enum PopulateOptions_e
        All
        ControllerModeChange
        RuntimeGridOnly
        StartTimeList
    End Enum

    Public Delegate Sub PopulateDelegate(ByVal opt As PopulateOptions_e)

    Public Sub Populate(ByVal popOpt As PopulateOptions_e)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New PopulateDelegate(AddressOf Populate), popOpt)
            Else
                ' All redraws everything. RuntimeGridOnly and ControllerModeChange both end in a
                ' full RefreshGui. StartTimeList only updates each slot's start times.
                If popOpt = PopulateOptions_e.All Then
                    RefreshGui()
                ElseIf popOpt = PopulateOptions_e.RuntimeGridOnly Then
                    ' Typically called by the programming form when a 1 or 2 second
                    ' loop timer fires. Makes this form act as the presenter to the
                    ' runtimes grid and summary tab.
                    RefreshRuntimesGrid()
                ElseIf popOpt = PopulateOptions_e.ControllerModeChange Then
                    RefreshProgramSlotStates()
                    ' RefreshRuntimesGrid runs RefreshGui too, so slot programs are assigned twice
                    ' on a mode change.
                    RefreshRuntimesGrid()
                ElseIf popOpt = PopulateOptions_e.StartTimeList Then
                    RefreshProgramSlot()
                End If
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Sub UpdateRuntimeGridAppearance()
        Try
            ' This updates the appearance of the runtime grid but doesn't repopulate the data of the cells
            Me.CtlRuntimes1.UpdateRuntimeGridAppearance()

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region "Slot Layout and Appearance"
    ''' <summary>
    ''' Changing the width resizes and re-shows slots but does not move them; their Left values
    ''' update only on the next RefreshGui.
    ''' </summary>
    Property SlotWidth() As Short
        ' This is the width of the individual program slots.
        Get
            SlotWidth = Me.objSlotWidth
        End Get
        Set(ByVal Value As Short)
            ' Make sure the principal objects know about the width change.
            Me.objSlotWidth = Value
            Me.SetSlotWidth()
        End Set
    End Property

    Private Sub SetSlotWidth()
        ' Sets the width of each slot with the intention of hiding or showing them
        ' depending on the group active mode selection.
        Try
            If Me.InvokeRequired Then
                Dim M As New DraraRen.GlobalUtility.ParameterlessDelegate(AddressOf SetSlotWidth)
                Me.Invoke(M)
            Else
                SetSlotWithOrder()

                ' Summary columns must share the slot width to line up under the slots; its first
                ' column (107) matches panLeft.
                Me.CtlProgramSummary1.GeneralColumnWidth = Me.objSlotWidth
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub SetSlotWithOrder()
        ' sets the slots with the order they are added into _ctrl.ProgramsList
        Try
            Dim i As Int16
            For Each ctrl As ctlProgramSlot In marrProgSlots
                ctrl.Width = Me.objSlotWidth
                ' Every slot is hidden and resized first so a smaller program count never leaves
                ' stale columns visible.
                ctrl.Visible = False
                i += 1S
            Next

            If Not Me.Controller Is Nothing Then
                ctlSlot1.Visible = True
                ctlSlot2.Visible = True
                ctlSlot3.Visible = True

                ' Slots 1 to 3 are shown whenever a controller is set, whatever the program count;
                ' only the count decides slots 4 to 6.
                Select Case Me.Controller.ProgramsList.Count
                    Case 4
                        ctlSlot4.Visible = True
                    Case 5
                        ctlSlot4.Visible = True
                        ctlSlot5.Visible = True
                    Case 6
                        ctlSlot4.Visible = True
                        ctlSlot5.Visible = True
                        ctlSlot6.Visible = True
                End Select
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleStartTimeChange(ByVal index As Integer)
        ' Handle when the user wants to see multiple start times.
        mobjStartTimeIndexNotifier.DoIndexChange(index)
        ' The scroller value is zero based, so value 0 is shown as start time 1.
        Me.lblStartTime.Text = (String.Format(GenericCommManager.I18n.GetString("CTLP_STARTTI_1589"), index + 1))
    End Sub

#End Region

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        initArray()
        Try
            ' Runs after InitializeComponent so the child controls exist. Me.Controls holds only
            ' ctlGroupBox, so the loop touches that one child directly.
            SetDoubleBuffering()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub SetDoubleBuffering()
        Try

            Dim ctrl As Control
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
            Me.UpdateStyles()

            For Each ctrl In Me.Controls
                IMMSControlsSupport.SetDoubleBuffer(ctrl)
            Next

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#Region " Handling Control Events "

    Private Sub ctlTimeEntry_Change(ByVal strEntryField As String) Handles ctlTimeEntry.Change
        Try
            If Me.Controller IsNot Nothing Then
                ' 20050928 Force a communications download to the time entry values.
                Me.Controller.RunEmulator(True)

                ' 20080411 Force a synch if we are talking to a 3200
                If TypeOf _ctrl Is ACCController Then
                    ' After an edit on an ACC controller this marks the program, station and
                    ' runtime data as needing a sync.
                    CType(_ctrl, ACCController).SynchStatus.SetFieldControllerProgramStationSSGRuntimeData() = True
                End If
            End If
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleETModeChange(ByVal sender As Object) Handles ctlSlot1.ETModeChanged
        Try
            ' Listeners run synchronously; if one throws, Populate is skipped.
            RaiseEvent ETModeChanged(sender)
            CtlRuntimes1.Populate()

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustChange(ByVal sender As Object) Handles ctlSlot1.SeasonAdjustChanged
        'Update program summary tab and runtimes grid.
        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot1.ReactToSeasonAdjustChange()

            'Update runtimes grid
            CtlRuntimes1.Populate()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustModeChange(ByVal sender As Object) Handles ctlSlot1.SeasonAdjustModeChanged
        ' Update program summary tab and runtimes grid.
        Try

            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot1.ReactToSeasonAdjustChange()

            'Update runtimes grid
            CtlRuntimes1.Populate()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleETModeChange2(ByVal sender As Object) Handles ctlSlot2.ETModeChanged
        Try
            ' An exception from a listener or from Populate is logged by this Catch.
            RaiseEvent ETModeChanged(sender)
            CtlRuntimes1.Populate()

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustChange2(ByVal sender As Object) Handles ctlSlot2.SeasonAdjustChanged
        'Update program summary tab and runtimes grid.


        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot2.ReactToSeasonAdjustChange()

            'Update runtimes grid
            CtlRuntimes1.Populate()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Sub HandleSeasonAdjustModeChange2(ByVal sender As Object) Handles ctlSlot2.SeasonAdjustModeChanged
        ' Update program summary tab and runtimes grid.
        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot2.ReactToSeasonAdjustChange()

            'Update runtimes grid
            CtlRuntimes1.Populate()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleETModeChange3(ByVal sender As Object) Handles ctlSlot3.ETModeChanged
        Try
            RaiseEvent ETModeChanged(sender)
            CtlRuntimes1.Populate()

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustChange3(ByVal sender As Object) Handles ctlSlot3.SeasonAdjustChanged
        'Update program summary tab and runtimes grid.


        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot3.ReactToSeasonAdjustChange()

            'Update runtimes grid
            CtlRuntimes1.Populate()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustModeChange3(ByVal sender As Object) Handles ctlSlot3.SeasonAdjustModeChanged
        ' Update program summary tab and runtimes grid.
        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot3.ReactToSeasonAdjustChange()

            'Update runtimes grid
            CtlRuntimes1.Populate()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleETModeChange4(ByVal sender As Object) Handles ctlSlot4.ETModeChanged
        Try
            RaiseEvent ETModeChanged(sender)
            CtlRuntimes1.Populate()

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustChange4(ByVal sender As Object) Handles ctlSlot4.SeasonAdjustChanged
        'Update program summary tab and runtimes grid.

        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot4.ReactToSeasonAdjustChange()

            'Update runtimes grid
            CtlRuntimes1.Populate()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustModeChange4(ByVal sender As Object) Handles ctlSlot4.SeasonAdjustModeChanged
        ' Update program summary tab and runtimes grid.
        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot4.ReactToSeasonAdjustChange()

            'Update runtimes grid
            CtlRuntimes1.Populate()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleETModeChange5(ByVal sender As Object) Handles ctlSlot5.ETModeChanged
        Try
            RaiseEvent ETModeChanged(sender)
            CtlRuntimes1.Populate()

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustChange5(ByVal sender As Object) Handles ctlSlot5.SeasonAdjustChanged
        'Update program summary tab and runtimes grid.


        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot5.ReactToSeasonAdjustChange()
            'Update runtimes grid
            RefreshRuntimesGrid()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustModeChange5(ByVal sender As Object) Handles ctlSlot5.SeasonAdjustModeChanged
        'Update runtimes grid
        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot5.ReactToSeasonAdjustChange()
            RefreshRuntimesGrid()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleETModeChange6(ByVal sender As Object) Handles ctlSlot6.ETModeChanged
        Try
            RaiseEvent ETModeChanged(sender)
            CtlRuntimes1.Populate()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustChange6(ByVal sender As Object) Handles ctlSlot6.SeasonAdjustChanged
        ' Update program summary tab and runtimes grid.
        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot6.ReactToSeasonAdjustChange()
            'Update runtimes grid
            RefreshRuntimesGrid()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleSeasonAdjustModeChange6(ByVal sender As Object) Handles ctlSlot6.SeasonAdjustModeChanged
        ' Update program summary tab and runtimes grid.
        Try
            'set pgm and chngs as changed for cell color change in program LegacyCommon.SLetteres_e
            ctlSlot6.ReactToSeasonAdjustChange()
            'Update runtimes grid
            RefreshRuntimesGrid()
            UpdateRuntimeGridAppearance()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all six slots and forwards the slot's own program and point unchanged.
    ''' </summary>
    Private Sub HandleRunProgram(ByVal prog As ProgramBase, ByVal pt As Drawing.Point) Handles ctlSlot1.RunProgram, ctlSlot2.RunProgram, ctlSlot3.RunProgram, ctlSlot4.RunProgram, ctlSlot5.RunProgram, ctlSlot6.RunProgram
        ' This passes on an event that is initiated in the program slots.
        Try
            RaiseEvent RunProgram(prog, pt)
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The controller can raise RefreshGui off the UI thread; RefreshRuntimesGrid marshals through
    ''' Invoke before touching controls.
    ''' </summary>
    Private Sub HandleControllerEvent() Handles _ctrl.RefreshGui
        Try
            RefreshRuntimesGrid()
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

    Private Sub scrStartTimeScroll_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrStartTimeScroll.ValueChanged
        ' Fires on every scroller change, including the reset to 0 during a full refresh.
        HandleStartTimeChange(Me.scrStartTimeScroll.Value)
    End Sub
End Class
