' A user control that shows one ACCController across four keyed tabs (Scheduling, NonWaterWindows,
' ControllerHardware, StationSettings), each backed by child editor controls, and keeps
' ApplicationFeaturesManager's screen and sub-screen in step with the visible tab. Populate, run
' directly or by setting ControllerView, hands the controller to every child, swaps the no-data
' panel for the tab control, sizes the split container and reselects the tab that matches the
' stored sub-screen. Later tab switches record the new sub-screen and repopulate only that tab's
' children. Option Compare Text makes the string Select Case on tab keys case-insensitive.
Option Compare Text

Imports IMSCore
Imports GenericCommManager
Imports L337Toolkit

Public Class ctlRetrieveContainer

    Private Exceptor As New UnexpectedExceptionHandler("ctlRetrieveContainder")

    Private WithEvents _controller As IMSCore.CoreFramework.ACCController
    Public Property Controller() As CoreFramework.ACCController
        Get
            Return _controller
        End Get
        Set(ByVal value As CoreFramework.ACCController)
            ' Assigning here does not refresh the children, so Populate (or a ControllerView
            ' assignment) must follow before the tabs show the new controller.
            _controller = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Retrieve; Populate does not read it, so it only records the requested mode.
    ''' </summary>
    Private m_rvm As IMMSEnums.RetrieveViewMode_e = IMMSEnums.RetrieveViewMode_e.Retrieve

    Public Property ControllerView() As IMMSEnums.RetrieveViewMode_e
        Get
            Return m_rvm
        End Get
        Set(ByVal value As IMMSEnums.RetrieveViewMode_e)
            m_rvm = value
            ' Every assignment repopulates the whole control, even when the value is unchanged.
            Populate()
        End Set
    End Property
#Region " No display to show handlers "

    ''' <summary>
    ''' Exactly one of the tab control and the no-data panel is visible at a time;
    ''' ShowMessageDisplay is the reverse toggle.
    ''' </summary>
    Private Sub ShowMainDisplay()
        Try
            'Show and hide the displays
            Me.CtlNoDataToDisplay1.Hide()
            Me.UltraTabControl1.Show()

        Catch ex As Exception
            Exceptor.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ShowMessageDisplay()
        Try
            Me.UltraTabControl1.Hide()
            Me.CtlNoDataToDisplay1.Show()
        Catch ex As Exception
            Exceptor.HandleException(ex, True)
        End Try
    End Sub

#End Region

    Public Sub Populate()
        Try
            ' With no controller only the message is shown and the children keep whatever
            ' controller they last received.
            If _controller Is Nothing Then
                Me.ShowMessageDisplay()
                Exit Sub
            End If
            mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationScreen = mdlDeclarations.ApplicationScreen_e.RetrieveView
            ' When a tab is already active, the sub-screen follows its key, and a key outside the
            ' four cases leaves the previous sub-screen in place; with no active tab it falls back
            ' to Scheduling.
            If Not Me.UltraTabControl1.ActiveTab Is Nothing Then

                Select Case Me.UltraTabControl1.ActiveTab.Key
                    Case "Scheduling"
                        mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = mdlDeclarations.ApplicationSubScreen_e.Scheduling
                    Case "NonWaterWindows"
                        mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = mdlDeclarations.ApplicationSubScreen_e.NonWaterWindows
                    Case "ControllerHardware"
                        mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = mdlDeclarations.ApplicationSubScreen_e.ControllerHardware
                    Case "StationSettings"
                        mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = mdlDeclarations.ApplicationSubScreen_e.StationSettings
                End Select

            Else
                mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = mdlDeclarations.ApplicationSubScreen_e.Scheduling
            End If

            ' Cleared on each population, so the emulator flag always starts false for a freshly
            ' shown controller.
            _controller.HasRunEmulator = False
            Me.CtlProgramming1.Controller = _controller
            Me.CtlStationSettings1.Controller = _controller
            Me.CtlACCNonWaterWindows1.Controller = _controller
            Me.CtlProgramming1.Controller = _controller
            Me.CtlControllerSettings1.Controller = _controller
            Me.CtlACCSensor1.Controller = _controller

            Me.ShowMainDisplay()

            Try
                ' Panel1MinSize leaves room for Panel2's 415-pixel minimum plus 50 pixels, e.g. a
                ' width of 1000 gives 535. Sizing failures are reported here without stopping the
                ' tab reselection below.
                Me.SplitContainer1.Panel2MinSize = 415
                Me.SplitContainer1.Panel1MinSize = Me.SplitContainer1.Width - 415 - 50
                Me.SplitContainer1.SplitterDistance = CInt(Me.SplitContainer1.Width / 2)
            Catch ex As Exception
                Exceptor.HandleException(ex, True)
            End Try

            Try
                ' The stored sub-screen decides which tab is selected, so a sub-screen chosen
                ' earlier survives repopulation. Errors in this block are swallowed without
                ' reporting.
                If Not Me.UltraTabControl1.ActiveTab Is Nothing Then
                    Select Case mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen
                        Case mdlDeclarations.ApplicationSubScreen_e.ControllerHardware
                            Me.UltraTabControl1.Tabs.Item("ControllerHardware").Selected = True
                        Case mdlDeclarations.ApplicationSubScreen_e.NonWaterWindows
                            Me.UltraTabControl1.Tabs.Item("NonWaterWindows").Selected = True
                        Case mdlDeclarations.ApplicationSubScreen_e.Scheduling
                            Me.UltraTabControl1.Tabs.Item("Scheduling").Selected = True
                        Case mdlDeclarations.ApplicationSubScreen_e.StationSettings
                            Me.UltraTabControl1.Tabs.Item("StationSettings").Selected = True
                    End Select
                Else
                    Me.UltraTabControl1.Tabs.Item("Scheduling").Selected = True
                End If

            Catch ex As Exception

            End Try
        Catch ex As Exception
            Exceptor.HandleException(ex, True)
        End Try
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Try
            ' The tab styling is applied once here rather than on each Populate.
            Me.LoadApperance()
        Catch ex As Exception
            Exceptor.HandleException(ex, True)
        End Try

    End Sub

    Private Sub LoadApperance()
        Try
            'format tabs
            Me.UltraTabControl1.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007
            With Me.UltraTabControl1.ClientAreaAppearance
                .BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
                .BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
                ' The client area blends from this light grey to the blue-grey of BackColor2, top
                ' to bottom.
                .BackColor = Color.FromArgb(CInt(CType(217, Byte)), CInt(CType(217, Byte)), CInt(CType(217, Byte)))
                .BackColor2 = Color.FromArgb(CInt(CType(124, Byte)), CInt(CType(140, Byte)), CInt(CType(156, Byte)))
            End With
        Catch ex As Exception
            Exceptor.HandleException(ex, True)
        End Try

    End Sub


    Private Sub SplitContainer1_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles SplitContainer1.SplitterMoving
        Try

        Catch ex As Exception
            Exceptor.HandleException(ex, True)
        End Try

    End Sub

    Private Sub UltraTabControl1_ActiveTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles UltraTabControl1.ActiveTabChanged
        Try
            ' Tab changes are ignored while no controller is set or while LoadStatusManager
            ' reports a load in progress, so no child repopulates mid-load. Or evaluates both
            ' operands, so IsLoading is read even when _controller is Nothing.
            If _controller Is Nothing Or ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then Exit Sub


            ' Only the newly active tab's children are refreshed; the hardware tab refreshes two
            ' controls, and Scheduling uses the All option.
            Select Case e.Tab.Key
                Case "Scheduling"
                    mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = mdlDeclarations.ApplicationSubScreen_e.Scheduling
                    Me.CtlProgramming1.Populate(ctlProgramming.PopulateOptions_e.All)
                Case "NonWaterWindows"
                    mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = mdlDeclarations.ApplicationSubScreen_e.NonWaterWindows
                    Me.CtlACCNonWaterWindows1.Populate()
                Case "ControllerHardware"
                    mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = mdlDeclarations.ApplicationSubScreen_e.ControllerHardware
                    Me.CtlControllerSettings1.Populate()
                    Me.CtlACCSensor1.Populate()
                Case "StationSettings"
                    mdlApplicationFeatures.ApplicationFeaturesManager.ApplicationSubScreen = mdlDeclarations.ApplicationSubScreen_e.StationSettings
                    Me.CtlStationSettings1.Populate()
            End Select

        Catch ex As Exception
            Exceptor.HandleException(ex, True)
        End Try
    End Sub
End Class
