' Keeps a WinForms ToolBar and the first toolbar of an Infragistics UltraToolbarsManager matched
' to the current screen and to a set of overview filter flags. Construction tags the caller's
' buttons by index, appends eleven more and tags the Ultra tools by key, so the click handlers can
' branch on the tag enum. CustomizeMainToolbar applies a per-screen layout through
' ReorderMainToolbarButtons, and RefreshToolBar then overrides Settings, Add and Delete by user
' type. Filter clicks copy the button or tool state into m_filters and raise FilterChanged, while
' Month and Report are kept mutually exclusive.
Imports System.Windows.Forms
Imports System.Collections
Imports L337Toolkit

Public Class ToolbarMGR

#Region " Ultra Toolbar " 'Event declaration

    ''' <summary>
    ''' Raised by both toolbarclick overloads only after a filter toggle has been stored in
    ''' m_filters, passing this manager and m_filters. Clicks on Month, Report or any other button
    ''' never raise it.
    ''' </summary>
    Public Event FilterChanged(ByVal sender As Object, ByVal filterObj As IMSCore.OverviewFilters)
#End Region


    ''' <summary>
    ''' Created here and appended to MainToolbar by InitToolbars. The order in which they are added
    ''' fixes their indices 13 to 23, which InitToolbars then tags and hides by number.
    ''' </summary>
    Private WithEvents tbbAdd As New ToolBarButton
    Private WithEvents tbbDelete As New ToolBarButton
    Private WithEvents tbbVerify As New ToolBarButton
    Private WithEvents tbbExport As New ToolBarButton
    Private WithEvents tbbReport As New ToolBarButton
    Private WithEvents tbbMonth As New ToolBarButton
    ''' <summary>
    ''' Not declared WithEvents. InitToolbars styles it as a separator and adds it at index 19, the
    ''' only appended index that receives no tag.
    ''' </summary>
    Private tbbSeparator1 As New ToolBarButton
    Private WithEvents tbbWater As New ToolBarButton
    Private WithEvents tbbAlarms As New ToolBarButton
    Private WithEvents tbbNotes As New ToolBarButton
    Private WithEvents tbbNonWW As New ToolBarButton
    Private WithEvents tbbCustomReports As New ToolBarButton
    ''' <summary>
    ''' Supplied by the caller and expected to hold exactly 13 buttons at construction.
    ''' InitButtonTags writes indices up to 12, so fewer buttons throw. InitToolbars tags indices 13
    ''' to 23 on the assumption that its own buttons start at 13, so extra buttons would shift those
    ''' tags onto the wrong buttons.
    ''' </summary>
    Private WithEvents _mainToolbar As ToolBar
    ''' <summary>
    ''' Only Toolbars(0) is used, and every tool is looked up by string key. A key missing from that
    ''' toolbar throws and ends the Try block of the current method. Its ToolClick event is handled
    ''' by the second toolbarclick overload.
    ''' </summary>
    Private WithEvents _ultraTbar As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager


    ''' <summary>
    ''' Read by RefreshToolBar through ScreenManager to learn the current screen. The constructor
    ''' does not set it, so it has to be assigned before RefreshToolBar or CustomizeMainToolbar
    ''' runs.
    ''' </summary>
    Private m_scrMGR As ScreenMGR
    Private m_loginMGR As LoginMGR

    ''' <summary>
    ''' Every exception caught in this class goes here with the flag True, except those caught in
    ''' the Ultra ToolClick handler.
    ''' </summary>
    Private myHandler As New L337Toolkit.UnexpectedExceptionHandler("ToolbarMGR")
    ''' <summary>
    ''' Filled once at the end of InitToolbars with the buttons MainToolbar holds at that moment.
    ''' </summary>
    Private all As New ArrayList
    ''' <summary>
    ''' Current filter flags. InitToolbars seeds the Pushed state of the four filter buttons from
    ''' it, and both click handlers write into it before raising FilterChanged.
    ''' </summary>
    Private m_filters As New IMSCore.OverviewFilters
    ''' <summary>
    ''' Holds the last value passed to ReorderMainToolbarButtons, including values that match no
    ''' layout case.
    ''' </summary>
    Private m_enumDiplay As IMMSGUIEnumerations.GUIMainToolBar_gui = IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton
#Region " Property Setters and Getters "
    Public Property ScreenManager() As ScreenMGR
        Get
            Return m_scrMGR
        End Get
        Set(ByVal Value As ScreenMGR)
            m_scrMGR = Value
        End Set
    End Property

    Public Property LoginManager() As LoginMGR
        Get
            Return m_loginMGR
        End Get
        Set(ByVal Value As LoginMGR)
            m_loginMGR = Value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the object after construction does not update the Pushed state of the filter
    ''' buttons. InitToolbars set those once, from the object held at that time.
    ''' </summary>
    Public Property Filters() As IMSCore.OverviewFilters
        Get
            Return m_filters
        End Get
        Set(ByVal Value As IMSCore.OverviewFilters)
            m_filters = Value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the toolbar after construction leaves the appended buttons and their tags on the
    ''' old one, and the tbb fields keep pointing at those buttons.
    ''' </summary>
    Public Property MainToolbar() As ToolBar
        Get
            Return _mainToolbar
        End Get

        Set(ByVal Value As ToolBar)
            _mainToolbar = Value
        End Set
    End Property
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Order matters here. The toolbar and the Ultra manager must be stored before InitButtonTags
    ''' and InitToolbars, because both dereference them. InitButtonTags must also run before the
    ''' eleven buttons are appended, so that indices 0 to 12 still refer to the caller's own
    ''' buttons. A failure goes to myHandler and skips the remaining setup steps.
    ''' </summary>
    Public Sub New(ByVal tbar As ToolBar, ByVal tbarMGR As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager, ByVal filters As IMSCore.OverviewFilters)
        MyBase.New()

        Try
            Me.Filters = filters
            MainToolbar = tbar
            _ultraTbar = tbarMGR
            Me.InitButtonTags()
            ' The helper supplies the image list the strip's buttons draw from. It is assigned
            ' before InitToolbars adds the new buttons.
            Dim toolbarHelper As New RenvaVio.ctlToolbarHelper
            MainToolbar.ImageList = toolbarHelper.ImagListReference
            InitToolbars()
            Try
                ' Hides NonWW, Alarms and Notes on the WinForms strip. InitToolbars already hid
                ' them by index, so these lines take effect on their own only if that method threw
                ' before reaching its Visible steps. Water keeps whatever InitToolbars set.
                Me.tbbNonWW.Visible = False 'filtering functionality????
                Me.tbbAlarms.Visible = False
                Me.tbbNonWW.Visible = False
                Me.tbbNotes.Visible = False
            Catch ex As Exception
                myHandler.HandleException(ex, True)
            End Try
        Catch ex As Exception
            myHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Tags the caller's first thirteen buttons with the navigation enum values, and indices 5 and
    ''' 9 get no tag. A second call rewrites the same indices only, since the appended buttons sit
    ''' at 13 and above.
    ''' </summary>
    Public Sub InitButtonTags()
        MainToolbar.Buttons(0).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton
        MainToolbar.Buttons(1).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.backbutton
        MainToolbar.Buttons(2).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.printbutton
        MainToolbar.Buttons(3).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.syncallbutton
        MainToolbar.Buttons(4).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.savebutton
        MainToolbar.Buttons(6).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton
        MainToolbar.Buttons(7).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.overviewbutton
        MainToolbar.Buttons(8).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.analysisbutton
        MainToolbar.Buttons(10).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.loginbutton
        MainToolbar.Buttons(11).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.settingsbutton
        'arrange help tag
        MainToolbar.Buttons(12).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.helpbutton

    End Sub

#End Region
    ''' <summary>
    ''' Applies the user-type rule for Settings, Add and Delete on top of whatever
    ''' ReorderMainToolbarButtons set. On the home screen, Add and Delete are hidden for everyone
    ''' and only an administrator sees Settings. On any other screen, an administrator sees all
    ''' three and anyone else sees none. Example: the overview layout hides Add, but on the overview
    ''' screen an administrator gets Add and Delete shown again here.
    ''' </summary>
    Public Sub RefreshToolBar()
        Try
            ' The branch is decided by ScreenManager.CurrentScreen, not by the value last given to
            ' ReorderMainToolbarButtons. If ScreenManager is Nothing, the exception goes to
            ' myHandler and no tool changes.
            If Me.ScreenManager.CurrentScreen = IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton Then

                ' The user type is read anew on every call, so a change of user shows up at the
                ' next refresh.
                If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.UserType = GenericCommManager.mdlApplicationFeatures.EnumUserType.Administrator Then
                    Dim fileTool As Infragistics.Win.UltraWinToolbars.UltraToolbar
                    fileTool = Me._ultraTbar.Toolbars(0)
                    If Not fileTool Is Nothing Then
                        fileTool.Tools("Settings").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                        fileTool.Tools("Add").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                        fileTool.Tools("Delete").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    End If
                Else

                    Dim fileTool As Infragistics.Win.UltraWinToolbars.UltraToolbar
                    fileTool = Me._ultraTbar.Toolbars(0)
                    If Not fileTool Is Nothing Then
                        fileTool.Tools("Settings").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                        fileTool.Tools("Add").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                        fileTool.Tools("Delete").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    End If
                End If

            Else

                ' Outside the home screen, this branch reveals Add and Delete even on layouts that
                ' hid them, such as analysis or report.
                If GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.UserType = GenericCommManager.mdlApplicationFeatures.EnumUserType.Administrator Then
                    Dim fileTool As Infragistics.Win.UltraWinToolbars.UltraToolbar
                    fileTool = Me._ultraTbar.Toolbars(0)
                    If Not fileTool Is Nothing Then
                        fileTool.Tools("Settings").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                        fileTool.Tools("Add").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                        fileTool.Tools("Delete").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    End If
                Else

                    Dim fileTool As Infragistics.Win.UltraWinToolbars.UltraToolbar
                    fileTool = Me._ultraTbar.Toolbars(0)
                    If Not fileTool Is Nothing Then
                        ' Non-administrators get these three hidden on every screen. The Add,
                        ' Delete and Verify set shown by the program layout therefore ends with
                        ' only Verify visible.
                        fileTool.Tools("Settings").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                        fileTool.Tools("Add").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                        fileTool.Tools("Delete").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    End If
                End If

            End If
        Catch ex As Exception
            myHandler.HandleException(ex, True)
        End Try
    End Sub
#Region " Button Presets "
    ''' <summary>
    ''' Changes the buttons in the main toolbar based on the selected button
    ''' </summary>
    Public Sub ReorderMainToolbarButtons(ByVal btnEnum As IMMSGUIEnumerations.GUIMainToolBar_gui)
        Try
            ' Recorded before the Select, so it changes even when no case matches or a tool lookup
            ' fails.
            m_enumDiplay = btnEnum
            ' Each case sets every listed tool, so the result does not depend on the previous
            ' layout. Print shows where it prints (program, overview and report layouts); Export is
            ' hidden in every case. A value not listed keeps the current layout. If a key lookup
            ' throws, the rest of that case is skipped.
            Select Case btnEnum
                ' Home and SyncAll share one layout: every tool of the first group except Print is
                ' shown, and every tool of the second group is hidden.
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton, IMMSGUIEnumerations.GUIMainToolBar_gui.syncallbutton  'show home homebutton only
                    'Fileoperations menu
                    Me._ultraTbar.Toolbars(0).Tools("Home").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Back").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Print").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("SyncAll").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Save").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Program").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Overview").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Analysis").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Login").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Settings").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Help").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True

                    'Now making the toolbar a pure menu used to navigate to reports or for a combination of desired criteria
                    Me._ultraTbar.Toolbars(0).Tools("Add").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Delete").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Verify").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Export").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Report").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Month").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Water").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Alarms").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Notes").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("NonWW").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False

                ' The program layout hides its own Program tool and is the only layout that shows
                ' Add, Delete and Verify. RefreshToolBar may then hide Add and Delete again.
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton
                    'Fileoperations menu
                    Me._ultraTbar.Toolbars(0).Tools("Home").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Back").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Print").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("SyncAll").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Save").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Program").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Overview").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Analysis").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Login").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Settings").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Help").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True

                    'Now making the toolbar a pure menu used to navigate to reports or for a combination of desired criteria
                    Me._ultraTbar.Toolbars(0).Tools("Add").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Delete").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Verify").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Export").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Report").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Month").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Water").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Alarms").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Notes").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("NonWW").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                ' The overview layout is the only one that keeps every tool of the first group
                ' visible, including Overview itself. Report and Month are its only visible tools
                ' in the second group.
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.overviewbutton

                    'Fileoperations menu
                    Me._ultraTbar.Toolbars(0).Tools("Home").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Back").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Print").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("SyncAll").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Save").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Program").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Overview").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Analysis").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Login").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Settings").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Help").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True

                    'Now making the toolbar a pure menu used to navigate to reports or for a combination of desired criteria
                    Me._ultraTbar.Toolbars(0).Tools("Add").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Delete").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Verify").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Export").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    ' Report and Month are shown together only here and in the report layout. The
                    ' click handlers treat the pair so that selecting one clears the other.
                    Me._ultraTbar.Toolbars(0).Tools("Report").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Month").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Water").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Alarms").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Notes").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("NonWW").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                ' The analysis layout hides both Print and its own Analysis tool, and it hides
                ' every tool of the second group.
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.analysisbutton    'reveal more buttons for analysis screen
                    'Fileoperations menu
                    Me._ultraTbar.Toolbars(0).Tools("Home").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Back").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Print").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("SyncAll").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Save").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Program").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Overview").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Analysis").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Login").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Settings").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Help").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True

                    'Now making the toolbar a pure menu used to navigate to reports or for a combination of desired criteria
                    Me._ultraTbar.Toolbars(0).Tools("Add").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Delete").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Verify").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Export").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Report").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Month").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Water").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Alarms").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Notes").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("NonWW").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False

                ' The report layout matches the overview layout tool for tool, except that Program
                ' is hidden.
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.reportbutton      'show buttons for overview, analysis screens  
                    'Fileoperations menu
                    Me._ultraTbar.Toolbars(0).Tools("Home").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Back").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Print").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("SyncAll").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Save").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Program").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Overview").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Analysis").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Login").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Settings").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Help").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    'Now making the toolbar a pure menu used to navigate to reports or for a combination of desired criteria
                    Me._ultraTbar.Toolbars(0).Tools("Add").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Delete").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Verify").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Export").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Report").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Month").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.True
                    Me._ultraTbar.Toolbars(0).Tools("Water").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Alarms").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("Notes").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                    Me._ultraTbar.Toolbars(0).Tools("NonWW").InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.False
                ' Reachable only by direct callers. CustomizeMainToolbar returns before calling
                ' here for any value outside the six cases above, so this branch never runs
                ' through it.
                Case Else


            End Select


        Catch ex As Exception
            myHandler.HandleException(ex, True)
        Finally
            ' Hides the WinForms Export button, not the Ultra tool. It runs even after an
            ' exception or an unmatched value.
            tbbExport.Visible = False
        End Try
    End Sub
#End Region
#Region " Toolbar Button Customization "
    ''' <summary>
    ''' Entry point for a screen change. It passes on only the six screens that have a layout, then
    ''' applies the layout and the user-type override in that order. Any other value, such as back,
    ''' login or help, returns without touching either toolbar.
    ''' </summary>
    Public Sub CustomizeMainToolbar(ByVal btnEnum As IMMSGUIEnumerations.GUIMainToolBar_gui)
        Try

            Select Case btnEnum

                ' Neither of these two Case groups carries code; matching one simply lets
                ' execution continue to the calls below.
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton, IMMSGUIEnumerations.GUIMainToolBar_gui.analysisbutton

                Case IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton, IMMSGUIEnumerations.GUIMainToolBar_gui.syncallbutton,
                IMMSGUIEnumerations.GUIMainToolBar_gui.overviewbutton, IMMSGUIEnumerations.GUIMainToolBar_gui.reportbutton

                Case Else
                    Exit Sub
            End Select

            ' Must come before RefreshToolBar. The layout sets Settings, Add and Delete per
            ' screen, and the refresh then overwrites those three by user type. In the reverse
            ' order, a non-administrator on the program screen would end up seeing Add and Delete.
            Me.ReorderMainToolbarButtons(btnEnum)

            Me.RefreshToolBar()
        Catch ex As Exception
            myHandler.HandleException(ex, True)
        Finally
            Try

            Catch ex As Exception
            End Try
        End Try
    End Sub
#End Region
#Region "Initialization"
    ''' <summary>
    ''' Extends the WinForms strip and tags both toolbars. It runs from the constructor after
    ''' InitButtonTags has tagged the original buttons.
    ''' </summary>
    Private Sub InitToolbars()

        Try
            ' Layout is suspended while the buttons are added and hidden, and resumed at the end
            ' so the strip lays out once.
            Me.MainToolbar.SuspendLayout()
            ' Pushed is copied from the filters before any click can happen, so a filter that
            ' starts on shows its button pressed.
            tbbWater.Pushed = Filters.WaterFilter
            tbbAlarms.Pushed = Filters.AlarmFilter
            tbbNotes.Pushed = Filters.NotesFilter
            tbbNonWW.Pushed = Filters.NonWaterWindowFilter
            tbbSeparator1.Style = ToolBarButtonStyle.Separator

            ' The order of these Adds fixes the indices used below: Add lands at 13 and NonWW at
            ' 23, given the 13 buttons the toolbar already had.
            Me.MainToolbar.Buttons.Add(Me.tbbAdd)
            Me.MainToolbar.Buttons.Add(Me.tbbDelete)
            Me.MainToolbar.Buttons.Add(Me.tbbVerify)
            Me.MainToolbar.Buttons.Add(Me.tbbExport)
            Me.MainToolbar.Buttons.Add(Me.tbbReport)
            Me.MainToolbar.Buttons.Add(Me.tbbMonth)
            Me.MainToolbar.Buttons.Add(Me.tbbSeparator1)
            Me.MainToolbar.Buttons.Add(Me.tbbWater)
            Me.MainToolbar.Buttons.Add(Me.tbbAlarms)
            Me.MainToolbar.Buttons.Add(Me.tbbNotes)
            Me.MainToolbar.Buttons.Add(Me.tbbNonWW)


            ' Index 19 is tbbSeparator1 and is skipped. These tags are what toolbarclick compares
            ' to choose its branch.
            Me.MainToolbar.Buttons(13).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.addbutton
            Me.MainToolbar.Buttons(14).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.deletebutton
            Me.MainToolbar.Buttons(15).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.verifybutton
            Me.MainToolbar.Buttons(16).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.exportbutton
            Me.MainToolbar.Buttons(17).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.reportbutton
            Me.MainToolbar.Buttons(18).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.monthbutton
            Me.MainToolbar.Buttons(20).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.waterbutton
            Me.MainToolbar.Buttons(21).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.alarmsbutton
            Me.MainToolbar.Buttons(22).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.notesbutton
            Me.MainToolbar.Buttons(23).Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.nonWWbutton

            ' The Ultra tools get the same enum values by key, so the Ultra ToolClick handler can
            ' use the same branching as the ToolBar handler.
            Me._ultraTbar.Toolbars(0).Tools("Home").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton
            Me._ultraTbar.Toolbars(0).Tools("Back").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.backbutton
            Me._ultraTbar.Toolbars(0).Tools("Print").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.printbutton
            Me._ultraTbar.Toolbars(0).Tools("SyncAll").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.syncallbutton
            Me._ultraTbar.Toolbars(0).Tools("Save").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.savebutton
            Me._ultraTbar.Toolbars(0).Tools("Program").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.programbutton
            Me._ultraTbar.Toolbars(0).Tools("Overview").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.overviewbutton
            Me._ultraTbar.Toolbars(0).Tools("Analysis").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.analysisbutton
            Me._ultraTbar.Toolbars(0).Tools("Login").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.loginbutton
            Me._ultraTbar.Toolbars(0).Tools("Settings").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.settingsbutton
            Me._ultraTbar.Toolbars(0).Tools("Help").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.helpbutton
            Me._ultraTbar.Toolbars(0).Tools("Add").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.addbutton
            Me._ultraTbar.Toolbars(0).Tools("Delete").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.deletebutton
            Me._ultraTbar.Toolbars(0).Tools("Verify").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.verifybutton
            Me._ultraTbar.Toolbars(0).Tools("Export").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.exportbutton
            Me._ultraTbar.Toolbars(0).Tools("Report").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.reportbutton
            Me._ultraTbar.Toolbars(0).Tools("Month").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.monthbutton
            Me._ultraTbar.Toolbars(0).Tools("Water").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.waterbutton
            Me._ultraTbar.Toolbars(0).Tools("Alarms").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.alarmsbutton
            Me._ultraTbar.Toolbars(0).Tools("Notes").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.notesbutton
            Me._ultraTbar.Toolbars(0).Tools("NonWW").Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.nonWWbutton

            ' Every appended button, the separator included, starts hidden on the WinForms strip.
            ' The caller's original buttons keep their visibility.
            Me.MainToolbar.Buttons(13).Visible = False
            Me.MainToolbar.Buttons(14).Visible = False
            Me.MainToolbar.Buttons(15).Visible = False
            Me.MainToolbar.Buttons(16).Visible = False
            Me.MainToolbar.Buttons(17).Visible = False
            Me.MainToolbar.Buttons(18).Visible = False
            Me.MainToolbar.Buttons(19).Visible = False
            Me.MainToolbar.Buttons(20).Visible = False
            Me.MainToolbar.Buttons(21).Visible = False
            Me.MainToolbar.Buttons(22).Visible = False
            Me.MainToolbar.Buttons(23).Visible = False
            Me.tbbExport.Visible = False


            ' Copies the button references present now, which is all 24 if every step above
            ' succeeded. Buttons added or removed later are not reflected.
            all.AddRange(Me.MainToolbar.Buttons)
            Me.MainToolbar.ResumeLayout()
        Catch ex As Exception
            myHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region "Eventhandlers"
    ''' <summary>
    ''' Handles clicks on the WinForms strip. It has no Handles clause, so it runs only if attached
    ''' to a ButtonClick event with AddHandler. The four filter buttons toggle and report through
    ''' FilterChanged, and Month and Report act as a pair. Every other button falls through to L1
    ''' and exits without effect.
    ''' </summary>
    Private Sub toolbarclick(ByVal b As Object, ByVal c As System.Windows.Forms.ToolBarButtonClickEventArgs)
        Try
            ' The nested Ifs send control to L1 unless the tag is one of the four filter values.
            ' Tag is an Object, so each comparison against the enum is late-bound.
            If Not (c.Button.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.waterbutton) Then
                If Not (c.Button.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.alarmsbutton) Then
                    If Not (c.Button.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.notesbutton) Then
                        If Not (c.Button.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.nonWWbutton) Then
                            GoTo L1 'Dont change state if it is a one time click kind of button
                        End If
                    End If
                End If
            End If
            ' Pushed is flipped by hand, and the new value becomes the filter. For example, a
            ' pressed Water button clicked once ends up not pushed, and WaterFilter becomes False.
            c.Button.Pushed = Not c.Button.Pushed
            Dim info As IMMSGUIEnumerations.GUIMainToolBar_gui = c.Button.Tag
            Select Case info
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.waterbutton
                    Me.m_filters.WaterFilter = c.Button.Pushed
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.alarmsbutton
                    Me.m_filters.AlarmFilter = c.Button.Pushed
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.nonWWbutton
                    Me.m_filters.NonWaterWindowFilter = c.Button.Pushed
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.notesbutton
                    Me.m_filters.NotesFilter = c.Button.Pushed
            End Select
            ' Raised once per filter click, after the flag is stored. It carries the whole
            ' m_filters object, not just the flag that changed.
            RaiseEvent FilterChanged(Me, Me.m_filters)
            Exit Sub

' Month and Report behave as a radio pair: clicking either one presses it and releases the other,
' and clicking the pressed one again keeps it pressed. Neither click raises FilterChanged.
L1:         If c.Button.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.monthbutton Then

                ' Sets the fields rather than c.Button. They are the same objects because
                ' InitToolbars put these tags on these buttons.
                Me.tbbMonth.Pushed = True
                Me.tbbReport.Pushed = Not Me.tbbMonth.Pushed
                Exit Sub
            ElseIf c.Button.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.reportbutton Then
                Me.tbbReport.Pushed = True
                Me.tbbMonth.Pushed = Not Me.tbbReport.Pushed
                Exit Sub
            Else : Exit Sub
            End If
            Exit Sub

        Catch ex As Exception
            myHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Ultra counterpart of the handler above, wired through Handles. Filter tools are cast to
    ''' StateButtonTool and their Checked value is copied unchanged, with no manual toggle. An
    ''' exception here, such as a failed cast, ends the handler without reaching myHandler, so no
    ''' filter changes and no event is raised.
    ''' </summary>
    Private Sub toolbarclick(ByVal b As Object, ByVal c As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles _ultraTbar.ToolClick
        Try
            If Not (c.Tool.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.waterbutton) Then
                If Not (c.Tool.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.alarmsbutton) Then
                    If Not (c.Tool.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.notesbutton) Then
                        If Not (c.Tool.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.nonWWbutton) Then
                            GoTo L1 'Dont change state if it is a one time click kind of button
                        End If
                    End If
                End If
            End If

            Dim info As IMMSGUIEnumerations.GUIMainToolBar_gui = c.Tool.Tag
            Select Case info
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.waterbutton
                    ' The cast requires the Water, Alarms, Notes and NonWW tools to be
                    ' StateButtonTool instances in the Ultra toolbar.
                    Me.m_filters.WaterFilter = CType(c.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.alarmsbutton
                    Me.m_filters.AlarmFilter = CType(c.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.nonWWbutton
                    Me.m_filters.NonWaterWindowFilter = CType(c.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
                Case IMMSGUIEnumerations.GUIMainToolBar_gui.notesbutton
                    Me.m_filters.NotesFilter = CType(c.Tool, Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
            End Select
            ' Raised with the same sender and the same object as on the WinForms path, so
            ' subscribers cannot tell which toolbar was clicked.
            RaiseEvent FilterChanged(Me, Me.m_filters)
            Exit Sub

' Whatever state the Month tool has when this runs, Report is set to the opposite, and the Report
' branch does the same for Month. After either click, exactly one of the pair is checked. Example:
' Month checked leaves Report unchecked, and Month unchecked leaves Report checked. Unlike the
' WinForms path, the clicked tool is not forced to checked; its partner follows whatever state the
' clicked tool has.
L1:         If c.Tool.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.monthbutton Then
                If CType(Me._ultraTbar.Toolbars(0).Tools("Month"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked Then
                    CType(Me._ultraTbar.Toolbars(0).Tools("Report"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = False
                Else : CType(Me._ultraTbar.Toolbars(0).Tools("Report"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = True
                End If
                Exit Sub
            ElseIf c.Tool.Tag = IMMSGUIEnumerations.GUIMainToolBar_gui.reportbutton Then
                If CType(Me._ultraTbar.Toolbars(0).Tools("Report"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked Then
                    CType(Me._ultraTbar.Toolbars(0).Tools("Month"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = False
                Else : CType(Me._ultraTbar.Toolbars(0).Tools("Month"), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = True
                End If
                Exit Sub
            Else : Exit Sub
            End If
            Exit Sub

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
