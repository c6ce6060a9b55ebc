' Implements a home-screen user control that lists either the sites of a system or the controllers
' of one site in a ListView, alongside a status panel, an emulator display panel and a tab control
' with site, communication and optional map tabs. Each listing path clears and rebuilds the
' columns through setupColumns, reads alarm counts from the database once per call, adds one row
' per site or controller tagged with that object, and then tries to highlight the system's current
' selection again. Selecting a row runs SelectLV, which raises SelectionChanged, updates
' _selectedObject and the system's SelectedObject, and calls ThinCommTVSS. ThinCommTVSS then
' refreshes the status panel, the Communication tab and the emulator panel. The fields
' _selectedObject and mCommandSelected are shared by the listing, selection and double-click
' paths, and many methods first re-run themselves on the UI thread through Invoke.
Option Compare Text
Option Explicit On

Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinTabControl
Imports DraraRen.GlobalUtility
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore
Imports IMSCore.IMMSSQLDBAccess
Imports ValviRex.mdlShared
Imports RenvaVio.ctlHomeScreenStatusPanel
Imports System.ComponentModel

Public Class ctlHomeScreen

    ''' <summary>
    ''' Every Catch in this class hands its exception to this one handler, created with the
    ''' control's name, and does not rethrow it itself.
    ''' </summary>
    Private mHandler As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("ctlHomeScreen")

    Public Event GeneratePopMenu(ByVal newSelect As IMSCore.IMMSEnums.IMMSCommandType_e, _
                                 ByVal cmd As IMSCore.CoreFramework.CommanderTreenode, _
                                 ByVal pt As System.Drawing.Point, ByVal mt As IMSCore.IMMSEnums.MenuType_e)

    ''' <summary>
    ''' Raised only by SelectListView on a double-click, with SiteType or ControllerType and the
    ''' shared mCommandSelected node, whose IMMSItem has just been set to the clicked row's object.
    ''' </summary>
    Public Event DoubleclickDisplay(ByVal type As IMSCore.IMMSEnums.IMMSCommandType_e, ByVal comd As IMSCore.CoreFramework.CommanderTreenode)

    ''' <summary>
    ''' Re-raised by setCommStatusDisplay from the status panel's own EnterRetrievalMode, with this
    ''' control as sender instead of the panel.
    ''' </summary>
    Public Event EnterRetrievalMode(ByVal sender As Object)

    ''' <summary>
    ''' Raised only inside SelectLV. SelectLV runs on the ListView's SelectedIndexChanged, so
    ''' selecting a row in code through setSelectedObject can raise it too, not just a user click.
    ''' </summary>
    Public Event SelectionChanged(ByVal sender As Object, ByVal selObj As ISystemDevice)

    ''' <summary>
    ''' Declared WithEvents, so CommFinished relists through getListSystem and UnitsChanged
    ''' refreshes through onUnitsChanged. Assigning a new system through SystemObject moves both
    ''' handlers to it and detaches them from the old one.
    ''' </summary>
    Private WithEvents _systemObject As IMSCore.CoreFramework.IMMSSystem

    ''' <summary>
    ''' Builds the designer controls, then sets fixed sizes, hides the emulator panel until a
    ''' controller is selected, styles the tab control and applies translated text.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Setup errors are reported through mHandler and construction goes on, so the control is
        ' still created, possibly only partly styled.
        Try
            splPrograms.MinSize = 135
            pnlPrograms.Width = 135
            pnlBrivanixDisplay.Visible = False
            CtlHomeScreenStatusPanel1.Height = 36

            With UltraTabControl1
                .ViewStyle = ViewStyle.VisualStudio2005
                .ClientAreaAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
                .ClientAreaAppearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
                .ClientAreaAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .ClientAreaAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
            End With

            ' Translations run before any map tab exists, so only the SiteView and Communication
            ' tabs get text here. AddMapTab supplies the map tab's caption when it creates the
            ' tab.
            setLanguageStrings()
            SetupTabs()
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

        ' Wired outside the Try, so the MouseDown handler is attached even when the setup above
        ' fails.
        AddHandler lstItems.MouseDown, AddressOf lstItems_MouseDown
    End Sub

    ''' <summary>
    ''' Must be set before a user selects a row. SelectLV writes the chosen device into
    ''' SystemObject.SelectedObject, and the listing methods read its SelectedObject to restore the
    ''' highlighted row.
    ''' </summary>
    Public Property SystemObject() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return Me._systemObject
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.IMMSSystem)
            Me._systemObject = Value

        End Set
    End Property
    Public Sub RemoveMapContainer()
        Try
            Dim tab As UltraTab = mapTab
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A shared control appears on every tab unless that tab excludes it. The container is
    ''' therefore added once and then excluded from each tab whose key is not "Site Map View", which
    ''' leaves it visible only on the map tab. Exclusions are made only for tabs present when this
    ''' runs; a tab added later gets none.
    ''' </summary>
    Public Sub AddMapContainer(ByVal ctl As ctlMapContainer)
        Try
            UltraTabControl1.SharedControls.Add(ctl)
            Dim tb As UltraTab
            For Each tb In UltraTabControl1.Tabs

                ' Option Compare Text makes this key comparison case-insensitive.
                If tb.Key <> "Site Map View" Then
                    tb.ExcludedSharedControls.Add(ctl)
                End If

            Next
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try


    End Sub

    Private Delegate Sub AddMapTabDelegate()

    ''' <summary>
    ''' Holds the tab created by AddMapTab; it is Nothing until that method has run.
    ''' </summary>
    Dim mapTab As UltraTab
    ''' <summary>
    ''' Creates the map tab with the key "Site Map View", the key that AddMapContainer, SetActiveTab
    ''' and the ActiveTabChanged handler look for. A call from another thread is sent to the UI
    ''' thread with Invoke and returns after it has run there.
    ''' </summary>
    Public Sub AddMapTab()
        If InvokeRequired Then
            Dim dout As AddMapTabDelegate = AddressOf AddMapTab
            Invoke(dout)
            Exit Sub
        End If

        Try
            mapTab = UltraTabControl1.Tabs.Add("Site Map View", I18n.GetString("FRMG_CTLRMAP_2190"))
            ' VisibleIndex 1 puts the map tab in second place among the visible tabs, whatever
            ' order it was added in.
            If mapTab IsNot Nothing Then mapTab.VisibleIndex = 1
        Catch ex As Exception
            mHandler.HandleException(ex, True)

        End Try

    End Sub

    Private Delegate Sub DelegateSetActiveTab(ByVal iTab As Integer)
    ''' <summary>
    ''' Maps 0 to the SiteView tab, 1 to the Communication tab and 2 to the map tab; any other index
    ''' does nothing. Every selection still passes through ActiveTabChanging, which cancels the
    ''' switch while SystemObject is communicating, so the requested tab may stay unselected.
    ''' </summary>
    Public Sub SetActiveTab(ByVal iTabIndex As Integer)
        Dim delSetActiveTab As DelegateSetActiveTab
        Try
            If Me.InvokeRequired Then
                delSetActiveTab = New DelegateSetActiveTab(AddressOf Me.SetActiveTab)
                Me.Invoke(delSetActiveTab, New Object() {iTabIndex})
            Else
                If iTabIndex = 0 Then UltraTabControl1.Tabs("SiteView").Selected = True
                If iTabIndex = 1 Then
                    ' ThinCommTVSS hides this tab whenever the selection is not a system, so it is
                    ' shown again before being selected.
                    If UltraTabControl1.Tabs("Communication").Visible = False Then UltraTabControl1.Tabs("Communication").Visible = True
                    UltraTabControl1.Tabs("Communication").Selected = True
                End If
                If iTabIndex = 2 Then
                    Try
                        ' The map tab is selected only when graphics are enabled. The inner Try
                        ' keeps a failure in this branch inside its own handler.
                        If ApplicationFeaturesManager.GraphicsEnabled Then
                            UltraTabControl1.Tabs("Site Map View").Selected = True

                        End If
                    Catch ex As Exception
                        mHandler.HandleException(ex, True)
                    End Try
                End If
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Exposes CtlListener1 typed only as a UserControl. Its HideControl event is what switches
    ''' this control back to the first tab.
    ''' </summary>
    Public ReadOnly Property ThinCommStatusControl() As System.Windows.Forms.UserControl
        Get
            Return Me.CtlListener1
        End Get
    End Property

    Private Delegate Sub TVSSDelegate(ByVal obj As ISystemDevice)

    ''' <summary>
    ''' Refreshes everything that depends on the selection: the status panel, the Communication tab
    ''' and the emulator panel. The obj argument drives the first two, but SetupGannt reads
    ''' _selectedObject, so each caller assigns that field before calling. SelectedObject, SelectLV
    ''' and onUnitsChanged all do so. Calls from other threads are sent to the UI thread first.
    ''' </summary>
    Private Sub ThinCommTVSS(ByVal obj As ISystemDevice)
        Try
            If InvokeRequired Then
                Dim d As New TVSSDelegate(AddressOf ThinCommTVSS)
                Invoke(d, New Object() {obj})
            Else
                setCommStatusDisplayUI(obj)
                Try


                    ' The Communication tab is visible only for a system; a site, a controller or
                    ' Nothing hides it. Example: selecting a site after the system hides the tab,
                    ' and SetActiveTab(1) would show it again.
                    If Not obj Is Nothing Then
                        If TypeOf obj Is CoreFramework.IMMSSystem Then
                            Me.UltraTabControl1.Tabs("Communication").Visible = True
                        Else
                            Me.UltraTabControl1.Tabs("Communication").Visible = False
                        End If
                    Else
                        Me.UltraTabControl1.Tabs("Communication").Visible = False
                    End If

                Catch ex As Exception
                    mHandler.HandleException(ex, True)
                End Try

                ' Runs after the tab toggle, so the emulator panel reflects the same selection:
                ' shown and filled for a controller, hidden otherwise.
                SetupGannt()
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Reading returns _selectedObject, which ListBoth and the site List overload also overwrite
    ''' directly. Those paths skip this setter, so they neither update _lastSite or _lastController
    ''' nor refresh the panels. Setting this property does not highlight any ListView row either;
    ''' setSelectedObject does that.
    ''' </summary>
    Public Property SelectedObject() As ISystemDevice

        Get
            Return _selectedObject
        End Get
        Set(ByVal Value As ISystemDevice)
            ' _selectedObject changes for any value. _lastSite and _lastController change only for a site or a
            ' controller and otherwise keep the last one seen.
            _selectedObject = Value
            Try
                If Not Value Is Nothing Then
                    If TypeOf Value Is IMSCore.CoreFramework.SiteBase Then
                        _lastSite = CType(Value, IMSCore.CoreFramework.SiteBase)
                    ElseIf TypeOf Value Is IMSCore.CoreFramework.ControllerBase Then
                        _lastController = CType(Value, IMSCore.CoreFramework.ControllerBase)
                    End If
                End If

                ' Also called for Nothing, which clears the status panel's selection and hides
                ' both the Communication tab and the emulator panel.
                ThinCommTVSS(Value)
            Catch ex As Exception
                mHandler.HandleException(ex, True)
            End Try

        End Set
    End Property


    Private WithEvents _lastController As IMSCore.CoreFramework.ControllerBase

    Private _lastSite As IMSCore.CoreFramework.SiteBase
    Private _selectedObject As ISystemDevice
    Private lastList As LastList_e = LastList_e.SystemList_e

    Public Delegate Sub SelectLVDelegate()

    ''' <summary>
    ''' Turns the first selected ListView row into the current selection. Its Tag becomes
    ''' _selectedObject and the system's SelectedObject, SelectionChanged is raised, and
    ''' ThinCommTVSS refreshes the panels. If SystemObject is Nothing, the assignment to its
    ''' SelectedObject fails after _selectedObject has already changed. The exception then goes to
    ''' mHandler and the panel refresh is skipped.
    ''' </summary>
    Private Sub SelectLV()

        Try
            If InvokeRequired Then
                Dim d As New SelectLVDelegate(AddressOf SelectLV)
                Invoke(d)
            Else
                Dim ole As ListViewItem
                ' SelectedIndexChanged also fires when a row is deselected or the list is cleared.
                ' With nothing selected, the method leaves _selectedObject as it was.
                If lstItems.SelectedItems.Count > 0 Then
                    ole = lstItems.SelectedItems(0)

                    ' The listing methods tag each row with its site or controller; a row with no
                    ' Tag, or a Tag of another type, is ignored.
                    If ole.Tag Is Nothing Then Exit Sub
                    If TypeOf ole.Tag Is ISystemDevice Then
                        'OK to cast
                    Else
                        Exit Sub
                    End If
                    Dim newObj As ISystemDevice = CType(ole.Tag, ISystemDevice)

                    If Not newObj Is Nothing Then
                        ' The event is raised before _selectedObject is updated, so a handler reading
                        ' SelectedObject still sees the previous selection.
                        RaiseEvent SelectionChanged(Me, newObj)
                        _selectedObject = newObj
                        SystemObject.SelectedObject = newObj

                        ThinCommTVSS(newObj)

                    End If
                End If
            End If

        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every selection change of lstItems, whether it comes from the user or from
    ''' setSelectedObject picking a row after a relisting.
    ''' </summary>
    Private Sub SelectLV(ByVal a As Object, ByVal b As System.EventArgs) Handles lstItems.SelectedIndexChanged
        Try
            SelectLV()
        Catch ex As System.InvalidCastException
            mHandler.HandleException(ex, True)
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the panel's request so owners of this control handle retrieval mode; the panel's
    ''' own argument is dropped.
    ''' </summary>
    Private Sub setCommStatusDisplay(ByVal a As Object) Handles CtlHomeScreenStatusPanel1.EnterRetrievalMode
        Try
            RaiseEvent EnterRetrievalMode(Me)
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub DISDelegate(ByVal obj As ISystemDevice)

    ''' <summary>
    ''' The status panel's SelectedObject is set only on the UI thread. A call from another thread
    ''' is repeated there through Invoke, and the calling copy then exits.
    ''' </summary>
    Private Sub setCommStatusDisplayUI(ByVal selObj As ISystemDevice)
        Try
            If InvokeRequired Then
                Dim d As New DISDelegate(AddressOf setCommStatusDisplayUI)
                Invoke(d, New Object() {selObj})

                Exit Sub
            End If
            CtlHomeScreenStatusPanel1.SelectedObject = selObj
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' After communication finishes, the list is rebuilt for whatever node the system's tree
    ''' selection holds. ListGeneric moves itself onto the UI thread, so this handler may run on the
    ''' thread that raised CommFinished.
    ''' </summary>
    Private Sub getListSystem(ByVal a As Object) Handles _systemObject.CommFinished
        Try

            ListGeneric(SystemObject.TreeviewSelection)

        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the status panel, the Communication tab and the emulator panel for the current
    ''' selection without changing which object is selected.
    ''' </summary>
    Private Sub onUnitsChanged(ByVal a As Object) Handles _systemObject.UnitsChanged
        Try
            ThinCommTVSS(SelectedObject)
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A resize can push the selected row out of view, so it is scrolled back into view. Only the
    ''' first selected row is considered.
    ''' </summary>
    Private Sub scrollListView(ByVal a As Object, ByVal b As System.EventArgs) Handles lstItems.Resize
        Try
            If lstItems.SelectedItems.Count > 0 Then lstItems.EnsureVisible(lstItems.SelectedItems(0).Index)
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Values for lastList: whether the list was last filled with a system's sites or with one
    ''' site's controllers.
    ''' </summary>
    Private Enum LastList_e As Integer
        SystemList_e = 0
        SiteList_e = 1
    End Enum

    Private Sub SetupTabs()
        Try

            With UltraTabControl1
                .ViewStyle = ViewStyle.VisualStudio2005
                .ClientAreaAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
                .ClientAreaAppearance.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element

                .ClientAreaAppearance.BackColor = Color.FromArgb(217, 217, 217)
                .ClientAreaAppearance.BackColor2 = Color.FromArgb(124, 140, 156)
            End With

        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

    End Sub



#Region "Translations"
    ''' <summary>
    ''' Applies translated text to the designer column headers, the group box title and the two
    ''' fixed tabs. setupColumns later clears and recreates all columns with the same keys, so these
    ''' headers only show until the first listing.
    ''' </summary>
    Private Sub setLanguageStrings()
        Try
            Dim tb As UltraTab

            Me.ColumnHeader1.Text = I18n.GetString("FRMC_NAME_294")
            Me.ColumnHeader2.Text = I18n.GetString("CTLH_TYPE_1485")
            Me.ColumnHeader3.Text = I18n.GetString("CTLH_SENSORS_1486")
            Me.ColumnHeader4.Text = I18n.GetString("TOOL_ALARMS_1125")
            Me.ColumnHeader5.Text = I18n.GetString("CTLC_STATUS_257")
            Me.ColumnHeader7.Text = I18n.GetString("CTLH_CHANGED_1487")
            Me.UltraGroupBox1.Text = I18n.GetString("CTLH_TITLEHO_2046")


            ' Tabs are matched by key, so every other tab, including a map tab if one exists,
            ' keeps its text.
            For Each tb In UltraTabControl1.Tabs

                If tb.Key = "SiteView" Then

                    tb.Text = I18n.GetString("CTLH_SITEVIE_1999")
                ElseIf tb.Key = "Communication" Then
                    tb.Text = I18n.GetString("CTLH_LASTCOM_2000")

                End If
            Next
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region


    Private Enum Mode_enum As Integer
        system_mode = 1
        site_mode
    End Enum

#Region "Sites in a system"

    ''' <summary>
    ''' Re-entry guard for the system ListBoth overload, which is the only method that sets or reads
    ''' it. A call arriving while that listing is in progress returns at once.
    ''' </summary>
    Private bUpdating As Boolean

    ''' <summary>
    ''' Clears rows and columns, then recreates the columns for the type of SelectedObject, which is
    ''' _selectedObject and not the object about to be listed. Six columns are made for a system
    ''' with at least one ACC site, a SiteACC or an ACCController, and five for everything else. The
    ''' sixth column therefore exists only where the listing methods add a sixth value.
    ''' </summary>
    Private Sub setupColumns()
        Dim col As ColumnHeader = Nothing
        Dim colCount As Integer
        Dim i As Integer
        Try
            lstItems.SmallImageList = imlSys_Site
            lstItems.Columns.Clear()
            lstItems.Items.Clear()
            ' With nothing selected, the list is left empty and without columns, so rows added
            ' afterwards have no visible columns.
            If SelectedObject Is Nothing Then Exit Sub

            If TypeOf SelectedObject Is CoreFramework.IMMSSystem Then
                If CType(SelectedObject, CoreFramework.IMMSSystem).HasAtLeastOneACC() Then
                    colCount = 6
                Else
                    colCount = 5
                End If
            ElseIf TypeOf SelectedObject Is CoreFramework.SiteACC Then
                colCount = 6
            ElseIf TypeOf SelectedObject Is CoreFramework.ACCController Then
                colCount = 6
            ElseIf TypeOf SelectedObject Is CoreFramework.BController Then
                colCount = 5
            ElseIf TypeOf SelectedObject Is CoreFramework.SiteConventional Then
                colCount = 5
            Else
                colCount = 5
            End If

            ' Columns are created in the order the listing methods append values: name, type,
            ' sensors, alarms, status, changed. Their widths add up to 691 pixels with six columns
            ' and 609 with five.
            For i = 1 To colCount
                Select Case i
                    Case 1
                        col = New ColumnHeader
                        col.Text = I18n.GetString("FRMC_NAME_294")
                        col.TextAlign = HorizontalAlignment.Left
                        col.Width = 165
                    Case 2
                        col = New ColumnHeader
                        col.Text = I18n.GetString("CTLH_TYPE_1485")
                        col.TextAlign = HorizontalAlignment.Center
                        col.Width = 100
                    Case 3
                        col = New ColumnHeader
                        col.Text = I18n.GetString("CTLH_SENSORS_1486")
                        col.TextAlign = HorizontalAlignment.Center
                        col.Width = 100
                    Case 4
                        col = New ColumnHeader
                        col.Text = I18n.GetString("TOOL_ALARMS_1125")
                        col.TextAlign = HorizontalAlignment.Center
                        col.Width = 94
                    Case 5
                        col = New ColumnHeader
                        col.Text = I18n.GetString("CTLC_STATUS_257")
                        col.TextAlign = HorizontalAlignment.Center
                        col.Width = 150
                    Case 6
                        col = New ColumnHeader
                        col.Text = I18n.GetString("CTLH_CHANGED_1487")
                        col.TextAlign = HorizontalAlignment.Center
                        col.Width = 82
                End Select
                lstItems.Columns.Add(col)
            Next
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Delegate Sub RefreshDelegate()

    ''' <summary>
    ''' Relists from whatever CommandSelected holds. A site relists its whole system, a controller
    ''' relists its site's controllers, and a system relists SystemObject. Each listing leaves
    ''' CommandSelected wrapping the last object it looped over. After a system listing of three
    ''' sites, this call therefore relists the System of the third site. After a site listing, it
    ''' relists that same site's controllers.
    ''' </summary>
    Public Sub RefreshAfterClearAlarms()
        Try
            If InvokeRequired Then
                Dim d As New RefreshDelegate(AddressOf RefreshAfterClearAlarms)
                Invoke(d)
            Else
                ' Nothing happens when no node or no item is set, for example before the first
                ' listing.
                If Not CommandSelected Is Nothing Then
                    If Not CommandSelected.IMMSItem Is Nothing Then
                        If TypeOf CommandSelected.IMMSItem Is CoreFramework.SiteBase Then
                            Dim immsSys As CoreFramework.IMMSSystem = CType(CommandSelected.IMMSItem, CoreFramework.SiteBase).System
                            ListSystem(immsSys)
                        ElseIf TypeOf CommandSelected.IMMSItem Is CoreFramework.ControllerBase Then
                            ListBoth(CType(CommandSelected.IMMSItem, CoreFramework.ControllerBase).Site)
                        ElseIf TypeOf CommandSelected.IMMSItem Is CoreFramework.IMMSSystem Then

                            Dim nobj As CoreFramework.IMMSSystem = Me.SystemObject
                            ListSystem(nobj)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

    End Sub

    Private Delegate Sub LDelegate(ByVal obj As CoreFramework.CommanderTreenode)


    ''' <summary>
    ''' Rebuilds the list for a tree node. A system lists its sites through ListSystem, a site lists
    ''' its controllers, and a controller lists the controllers of its own site. ListSystem and the
    ''' site listing each try to highlight SystemObject.SelectedObject first. The reselect below
    ''' runs after theirs, so when both objects are among the new rows, the previous selection is
    ''' selected last.
    ''' </summary>
    Public Sub ListGeneric(ByVal obj As CoreFramework.CommanderTreenode)
        Dim previousSelection As ISystemDevice
        Dim bIC As ControllerEmulation.SharedLib.IIMMSCommander

        Try
            If InvokeRequired Then
                Dim d As New LDelegate(AddressOf ListGeneric)
                Invoke(d, New Object() {obj})
            Else
                If obj Is Nothing Then Exit Sub

                ' _selectedObject is saved before relisting because rebuilding the rows drops the ListView
                ' selection. The saved object is reselected afterwards if it is among the new
                ' rows.
                previousSelection = _selectedObject
                If Not obj.IMMSItem Is Nothing Then
                    ' The node's item is held through the commander interface and then tested
                    ' against the three concrete kinds. An item of any other type lists nothing
                    ' but still triggers the reselect.
                    bIC = obj.IMMSItem
                    If Not bIC Is Nothing Then
                        If TypeOf bIC Is IMSCore.CoreFramework.IMMSSystem Then
                            ListSystem(CType(bIC, CoreFramework.IMMSSystem))

                        ElseIf TypeOf bIC Is IMSCore.CoreFramework.SiteBase Then
                            ListBoth(CType(bIC, CoreFramework.SiteBase))

                        ElseIf TypeOf bIC Is IMSCore.CoreFramework.ControllerBase Then
                            ListBoth(CType(bIC, CoreFramework.ControllerBase).Site)
                        End If
                    End If
                End If

                If Not previousSelection Is Nothing Then
                    setSelectedObject(previousSelection)
                End If
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Fills one row per site of immsSys: a label numbered by the site's position in SystemSites,
    ''' its communication type as the raw enum name, a sensor count, and an alarm count. ACC sites
    ''' also get an irrigation state and a changed flag. It does not set _selectedObject, so the
    ''' column layout follows whatever was selected before.
    ''' </summary>
    Public Sub ListSystem(ByVal immsSys As CoreFramework.IMMSSystem)
        Dim bAC As Boolean

        Try
            setupColumns()

            Dim alarmCountsBySiteDictionary_l As System.Collections.Generic.Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

            ' Alarm counts come from one query per listing, mode 0, keyed by the LocationID
            ' column. The Using block closes the connection before any row is built, so the
            ' database is not held during the UI work.
            Dim alarmCountsConn As New System.Data.SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
            Dim alarmCounts_dt As DataTable
            Using (alarmCountsConn)
                alarmCounts_dt = IMMSSQL2005DBAccess.GetAlarmCounts(alarmCountsConn, 0)
                For Each thisDataRow As DataRow In alarmCounts_dt.Rows
                    Dim siteID As Integer = CType(thisDataRow.Item("LocationID"), Integer)
                    Dim alarmCt_i As Integer
                    alarmCt_i = CType(thisDataRow.Item("AlarmCt"), Integer)
                    ' Only the first row for a LocationID is kept. If the query returned ID 5
                    ' twice with counts 2 and 7, the site with ID 5 would show 2.
                    If Not alarmCountsBySiteDictionary_l.ContainsKey(siteID) Then
                        alarmCountsBySiteDictionary_l.Add(siteID, alarmCt_i)
                    End If
                Next
            End Using

            Dim r As CoreFramework.SiteBase
            Dim lvw As ListViewItem
            Dim cti As Integer
            For Each r In immsSys.SystemSites
                Dim newButton As ControllerEmulation.SharedLib.IIMMSCommander = r 'Cast to interface
                ' After the loop, the node left in mCommandSelected holds the last site of
                ' SystemSites. That is what lets RefreshAfterClearAlarms relist that site's System
                ' later.
                mCommandSelected = New CoreFramework.CommanderTreenode(newButton)
                r = CType(newButton, CoreFramework.SiteBase)

                lvw = New ListViewItem
                ' The label number is the site's 1-based position in SystemSites. IndexOf returns
                ' the first match, so a site object present twice gets the same number both times.
                cti = immsSys.SystemSites.IndexOf(r)
                If cti < 0 Then Continue For
                cti += 1
                ' Numbers below 10 are padded to two digits: index 0 becomes "(01) " followed by
                ' the site name, and index 11 becomes "(12) " followed by the name.
                If cti < 10 Then
                    lvw.Text = "(" & Format(cti, "00") & ") " & r.SiteName
                Else
                    lvw.Text = "(" & cti & ") " & r.SiteName
                End If
                lvw.Tag = r
                ' Unlike the ListBoth overload, the comm type here is shown as the untranslated
                ' enum name.
                lvw.SubItems.Add([Enum].GetName(GetType(IMSCore.IMMSEnums.CommType_e), r.CommType))

                lstItems.Items.Add(lvw)
                If TypeOf r Is IMSCore.CoreFramework.SiteACC Then
                    lvw.ImageIndex = 6
                Else
                    lvw.ImageIndex = 1

                End If

                r.SiteControllers.Sort()

                ' ACC sites count items only on controllers whose type is not None. Each sensor
                ' counts if its type is not None or its SensorLocation is above 2. A flow meter of
                ' a type other than None adds one, and IsETConnected adds one more. Example: two
                ' typed sensors, an untyped sensor at location 3, a flow meter and IsETConnected
                ' give 5.
                If TypeOf r Is IMSCore.CoreFramework.SiteACC Then
                    Dim SiteSensorCounts As Integer = 0
                    For Each d As CoreFramework.ControllerBase In r.SiteControllers
                        If Not d.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then
                            For Each l As CoreFramework.Sensor In d.Sensors
                                Dim bIS As Boolean = (CType(l, CoreFramework.SensorACC).SensorLocation > 2)
                                If Not l.SensorType = IMSCore.IMMSEnums.SensorTypes_e.None Or bIS Then SiteSensorCounts += 1
                            Next
                            If Not d.FlowMeter Is Nothing Then
                                If Not d.FlowMeter.FlowMeterType = IMSCore.IMMSEnums.FlowMeterType_e.None Then SiteSensorCounts += 1
                            End If

                            If d.IsETConnected Then SiteSensorCounts += 1
                        End If
                    Next

                    If SiteSensorCounts > 0 Then
                        lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0SENSOR_1489"), SiteSensorCounts))
                    Else
                        lvw.SubItems.Add(I18n.GetString("CTLH_NOSENSO_1490"))

                    End If
                Else
                    ' Other sites count only sensors whose type is not None; flow meters and
                    ' IsETConnected are not counted here.
                    Dim SiteSensorCount As Integer = 0
                    For Each d As CoreFramework.ControllerBase In r.SiteControllers
                        If Not d.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then
                            For Each c As CoreFramework.Sensor In d.Sensors
                                If Not c.SensorType = IMSCore.IMMSEnums.SensorTypes_e.None Then SiteSensorCount += 1
                            Next
                        End If

                    Next
                    If SiteSensorCount > 0 Then
                        lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0SENSOR_1489"), SiteSensorCount))
                    Else
                        lvw.SubItems.Add(I18n.GetString("CTLH_NOSENSO_1490"))

                    End If

                End If
                Dim bIrr As Boolean = False
                Dim bFCP As Boolean = False
                bAC = False

                'Count the controllers in an ACC
                If TypeOf r Is CoreFramework.SiteACC Then
                    ' Over an ACC site's non-None ACC controllers, bIrr is set if any reports
                    ' irrigating, bFCP if any reports FCPChanged, and bAC if any has no ModeAlarms
                    ' at all.
                    For Each cc As CoreFramework.ControllerBase In r.SiteControllers
                        If Not cc.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then
                            If TypeOf cc Is CoreFramework.ACCController Then
                                If Not CType(cc, CoreFramework.ACCController).ModeAlarms Is Nothing Then
                                    If CType(cc, CoreFramework.ACCController).ModeAlarms.ControllerIsIrrigating Then bIrr = True
                                    If CType(cc, CoreFramework.ACCController).ModeAlarms.FCPChanged Then bFCP = True
                                Else
                                    bAC = True
                                End If
                            End If
                        End If
                    Next

                    Dim intAlarmCt As Integer = 0

                    ' A site absent from the counts, or with a count of 0, gets a blank alarm cell
                    ' rather than a zero.
                    If alarmCountsBySiteDictionary_l.ContainsKey(r.SiteID) Then
                        intAlarmCt = alarmCountsBySiteDictionary_l(r.SiteID)
                    End If
                    If intAlarmCt > 0 Then
                        lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0ALARMS_1492"), intAlarmCt))

                    Else
                        lvw.SubItems.Add("")
                    End If

                    ' The status cell prefers irrigating over N/A over idle, and the changed cell
                    ' prefers yes over N/A over no. Example: one controller irrigating and another
                    ' without ModeAlarms gives irrigating and N/A. If the first controller also
                    ' had FCPChanged, the changed cell would read yes.
                    If bIrr Then
                        lvw.SubItems.Add(I18n.GetString("CTLH_IRRIGAT_1493"))
                    ElseIf bAC Then
                        lvw.SubItems.Add(I18n.GetString("CTLC_NA_2149"))
                    Else
                        lvw.SubItems.Add(I18n.GetString("CTLH_IDLE_1494"))
                    End If
                    If bFCP Then
                        lvw.SubItems.Add(I18n.GetString("CTLE_YES_1362"))
                    ElseIf bAC Then
                        lvw.SubItems.Add(I18n.GetString("CTLC_NA_2149"))
                    Else
                        lvw.SubItems.Add(I18n.GetString("CTLE_NO_1363"))

                    End If
                Else
                    ' Non-ACC sites stop after the alarm cell, four values in all, which leaves
                    ' the status and changed columns empty.
                    Dim intAlarmCt As Integer = 0

                    If alarmCountsBySiteDictionary_l.ContainsKey(r.SiteID) Then
                        intAlarmCt = alarmCountsBySiteDictionary_l(r.SiteID)
                    End If
                    If intAlarmCt > 0 Then
                        lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0ALARMS_1492"), intAlarmCt))

                    Else
                        lvw.SubItems.Add("")
                    End If

                End If

                lstItems.SmallImageList = imlSys_Site

            Next

            ' The group box title becomes the system name. The system's current selection is then
            ' highlighted if one of the new rows is tagged with that same object.
            UltraGroupBox1.Text = immsSys.SystemName
            If Not SystemObject Is Nothing Then
                If Not SystemObject.SelectedObject Is Nothing Then
                    setSelectedObject(SystemObject.SelectedObject)
                End If
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

    End Sub


#End Region

#Region "List both system and site"

    ''' <summary>
    ''' Lists a system's sites much like ListSystem, with four differences: it is guarded against
    ''' re-entry, it marks the list as a system listing, it translates comm types, and it numbers
    ''' rows by LocalID instead of list position. It is reached through the public List overload for
    ''' a system, and calls from other threads are sent to the UI thread first.
    ''' </summary>
    Private Sub ListBoth(ByRef cmder As CoreFramework.CommanderTreenode, ByRef immsSys As CoreFramework.IMMSSystem, ByVal blnSelectNode As Boolean)
        Dim bAC As Boolean

        Try
            Try
                If InvokeRequired Then
                    Dim d As New DLBstatic(AddressOf ListBoth)
                    Invoke(d, New Object() {cmder, immsSys, blnSelectNode})
                    Exit Sub
                End If

                ' The guard is checked and set only after the thread switch, so it protects the
                ' run on the UI thread.
                If bUpdating Then Exit Sub
                bUpdating = True

                ' _selectedObject is assigned before the Nothing check, so passing no system clears the current
                ' selection without touching the list.
                _selectedObject = immsSys
                If immsSys Is Nothing Then Exit Sub

                mCommandSelected = cmder
                lastList = LastList_e.SystemList_e
                ' A Nothing node leaves CommandSelected as Nothing and the existing rows as they
                ' are, even though _selectedObject already holds immsSys.
                If cmder Is Nothing Then Exit Sub

                ' setupColumns reads _selectedObject, which now holds immsSys, so the column count follows this
                ' system.
                setupColumns()

                ' Uses the same query and first-row-wins rule as ListSystem: mode 0, keyed by
                ' LocationID.
                Dim alarmCountsBySiteDictionary_l As System.Collections.Generic.Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

                Dim alarmCountsConn As New System.Data.SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                Dim alarmCounts_dt As DataTable
                Using (alarmCountsConn)
                    alarmCounts_dt = IMMSSQL2005DBAccess.GetAlarmCounts(alarmCountsConn, 0)
                    For Each thisDataRow As DataRow In alarmCounts_dt.Rows
                        Dim siteID As Integer = CType(thisDataRow.Item("LocationID"), Integer)
                        Dim alarmCt_i As Integer
                        alarmCt_i = CType(thisDataRow.Item("AlarmCt"), Integer)
                        If Not alarmCountsBySiteDictionary_l.ContainsKey(siteID) Then
                            alarmCountsBySiteDictionary_l.Add(siteID, alarmCt_i)
                        End If
                    Next
                End Using

                Dim r As CoreFramework.SiteBase
                Dim lvw As ListViewItem
                Dim cti As Integer
                For Each r In immsSys.SystemSites
                    Dim newButton As ControllerEmulation.SharedLib.IIMMSCommander = r 'Cast to interface
                    ' Each pass replaces mCommandSelected. Once the loop ends, CommandSelected
                    ' wraps the last site listed rather than cmder. SelectListView and
                    ' RefreshAfterClearAlarms read that node.
                    mCommandSelected = New CoreFramework.CommanderTreenode(newButton)
                    r = CType(newButton, CoreFramework.SiteBase)


                    lvw = New ListViewItem
                    ' Subtracting one and adding it back leaves the LocalID itself, and sites
                    ' below 1 are skipped. LocalID 0 gives -1 and no row, LocalID 3 gives "(03)",
                    ' and LocalID 12 gives "(12)".
                    cti = r.LocalID - 1
                    If cti < 0 Then Continue For
                    cti += 1
                    If cti < 10 Then
                        lvw.Text = "(" & Format(cti, "00") & ") " & r.SiteName
                    Else
                        lvw.Text = "(" & cti & ") " & r.SiteName
                    End If
                    lvw.Tag = r

                    ' Modem and Hardwire get translated text, TCPIP and GPRS are shown as they
                    ' are, and any other comm type leaves the cell blank. Option Compare Text
                    ' makes these name comparisons case-insensitive.
                    Dim commTypeText As String = String.Empty
                    If "Modem" = [Enum].GetName(GetType(IMSCore.IMMSEnums.CommType_e), r.CommType) Then
                        commTypeText = I18n.GetString("CTLS_MODEM_1671")
                    ElseIf "Hardwire" = [Enum].GetName(GetType(IMSCore.IMMSEnums.CommType_e), r.CommType) Then
                        commTypeText = I18n.GetString("CTLS_HARDWIR_1672")
                    ElseIf "TCPIP" = [Enum].GetName(GetType(IMSCore.IMMSEnums.CommType_e), r.CommType) Then
                        commTypeText = "TCPIP"
                    ElseIf "GPRS" = [Enum].GetName(GetType(IMSCore.IMMSEnums.CommType_e), r.CommType) Then
                        commTypeText = "GPRS"
                    End If
                    lvw.SubItems.Add(commTypeText)

                    lstItems.Items.Add(lvw)
                    If TypeOf r Is IMSCore.CoreFramework.SiteACC Then
                        lvw.ImageIndex = 6
                    Else
                        lvw.ImageIndex = 1

                    End If

                    ' Per-site state is reset on each pass, so one site's flags never carry over
                    ' to the next.
                    Dim intAlarmCtACC As Integer = 0
                    Dim intAlarmCt As Integer = 0
                    Dim bFCP As Boolean = False
                    Dim bIrr As Boolean = False
                    bAC = False

                    r.SiteControllers.Sort()

                    If TypeOf r Is IMSCore.CoreFramework.SiteACC Then
                        Dim SiteSensorCounts As Integer = 0
                        For Each d As CoreFramework.ControllerBase In r.SiteControllers
                            If Not d.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then
                                For Each l As CoreFramework.Sensor In d.Sensors
                                    Dim bIS As Boolean = (CType(l, CoreFramework.SensorACC).SensorLocation > 2)
                                    If Not l.SensorType = IMSCore.IMMSEnums.SensorTypes_e.None Or bIS Then SiteSensorCounts += 1
                                Next
                                If Not d.FlowMeter Is Nothing Then
                                    If Not d.FlowMeter.FlowMeterType = IMSCore.IMMSEnums.FlowMeterType_e.None Then SiteSensorCounts += 1
                                End If

                                If d.IsETConnected Then SiteSensorCounts += 1
                            End If
                        Next

                        If SiteSensorCounts > 0 Then
                            lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0SENSOR_1489"), SiteSensorCounts))
                        Else
                            lvw.SubItems.Add(I18n.GetString("CTLH_NOSENSO_1490"))

                        End If
                    Else
                        Dim SiteSensorCount As Integer = 0
                        For Each d As CoreFramework.ControllerBase In r.SiteControllers
                            If Not d.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then
                                For Each c As CoreFramework.Sensor In d.Sensors
                                    If Not c.SensorType = IMSCore.IMMSEnums.SensorTypes_e.None Then SiteSensorCount += 1
                                Next
                            End If

                        Next
                        If SiteSensorCount > 0 Then
                            lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0SENSOR_1489"), SiteSensorCount))
                        Else
                            lvw.SubItems.Add(I18n.GetString("CTLH_NOSENSO_1490"))

                        End If

                    End If

                    'Count the controllers in an ACC
                    If TypeOf r Is CoreFramework.SiteACC Then
                        For Each cc As CoreFramework.ControllerBase In r.SiteControllers
                            If Not cc.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then
                                If TypeOf cc Is CoreFramework.ACCController Then
                                    If Not CType(cc, CoreFramework.ACCController).ModeAlarms Is Nothing Then
                                        If CType(cc, CoreFramework.ACCController).ModeAlarms.ControllerIsIrrigating Then bIrr = True
                                        If CType(cc, CoreFramework.ACCController).ModeAlarms.FCPChanged Then bFCP = True
                                    Else
                                        bAC = True
                                    End If
                                End If
                            End If
                        Next

                        If alarmCountsBySiteDictionary_l.ContainsKey(r.SiteID) Then
                            intAlarmCtACC = alarmCountsBySiteDictionary_l(r.SiteID)
                        Else
                            intAlarmCtACC = 0
                        End If
                        If intAlarmCtACC > 0 Then
                            lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0ALARMS_1492"), intAlarmCtACC))

                        Else
                            lvw.SubItems.Add("")
                        End If

                        If bIrr Then
                            lvw.SubItems.Add(I18n.GetString("CTLH_IRRIGAT_1493"))
                        ElseIf bAC Then
                            lvw.SubItems.Add(I18n.GetString("CTLC_NA_2149"))
                        Else
                            lvw.SubItems.Add(I18n.GetString("CTLH_IDLE_1494"))
                        End If
                        If bFCP Then
                            lvw.SubItems.Add(I18n.GetString("CTLE_YES_1362"))
                        ElseIf bAC Then
                            lvw.SubItems.Add(I18n.GetString("CTLC_NA_2149"))
                        Else
                            lvw.SubItems.Add(I18n.GetString("CTLE_NO_1363"))

                        End If
                    Else
                        If alarmCountsBySiteDictionary_l.ContainsKey(r.SiteID) Then
                            intAlarmCt = alarmCountsBySiteDictionary_l(r.SiteID)
                        Else
                            intAlarmCt = 0
                        End If
                        If intAlarmCt > 0 Then
                            lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0ALARMS_1492"), intAlarmCt))

                        Else
                            lvw.SubItems.Add("")
                        End If

                    End If

                    lstItems.SmallImageList = imlSys_Site

                Next

                UltraGroupBox1.Text = immsSys.SystemName
                ' Reselecting is optional here. List passes True by default, and False keeps the
                ' rebuilt list without a highlighted row.
                If blnSelectNode AndAlso Not SystemObject Is Nothing AndAlso Not SystemObject.SelectedObject Is Nothing Then
                    setSelectedObject(SystemObject.SelectedObject)
                End If
            Catch ex As Exception
                mHandler.HandleException(ex, True)
            End Try
        Finally
            ' The flag is cleared on every exit path, including the early returns after it was
            ' set.
            bUpdating = False
        End Try

    End Sub


    ''' <summary>
    ''' Lists the controllers of one site, skipping those whose type is None. Alarm counts use query
    ''' mode 1, keyed by ControllerID, and the first row per ID is kept. Each row carries a label,
    ''' the type name, a sensor count, an alarm count, a state and, for ACC controllers only, a
    ''' changed flag. Columns follow _selectedObject as it stands when this runs.
    ''' </summary>
    Private Sub ListBoth(ByVal a As CoreFramework.SiteBase)
        Dim lvw As ListViewItem


        Try
            setupColumns()

            ' Rows appear in the order this sort leaves the controllers in.
            a.SiteControllers.Sort()
            Dim alarmCountsByControllerDictionary_l As System.Collections.Generic.Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
            Dim alarmCountsConn As New System.Data.SqlClient.SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
            Dim alarmCounts_dt As DataTable
            Using (alarmCountsConn)
                alarmCounts_dt = IMMSSQL2005DBAccess.GetAlarmCounts(alarmCountsConn, 1)

                For Each thisDataRow As DataRow In alarmCounts_dt.Rows
                    Dim ctrlrID As Integer = CType(thisDataRow.Item("ControllerID"), Integer)
                    Dim alarmct As Integer = CType(thisDataRow.Item("AlarmCt"), Integer)
                    If Not alarmCountsByControllerDictionary_l.ContainsKey(ctrlrID) Then
                        alarmCountsByControllerDictionary_l.Add(ctrlrID, alarmct)
                    End If
                Next
            End Using

            For Each r As CoreFramework.ControllerBase In a.SiteControllers
                Dim ctc As Integer = 0
                If Not r.ControllerType = IMSCore.IMMSEnums.ControllerType_e.None Then

                    Dim newButton As ControllerEmulation.SharedLib.IIMMSCommander = r 'Cast to interface
                    mCommandSelected = New CoreFramework.CommanderTreenode(newButton)
                    r = CType(newButton, CoreFramework.ControllerBase)

                    lvw = New ListViewItem

                    Dim locid As Integer
                    ' ACC controllers are numbered by ControllerAddress, all others by LocalID.
                    If TypeOf r Is CoreFramework.ACCController Then
                        locid = r.ControllerAddress
                    Else
                        locid = r.LocalID
                    End If

                    ' Negative numbers produce no row. Other numbers are padded to three digits: 7
                    ' gives "(007)", 45 gives "(045)", and 1234 keeps all four digits.
                    If locid >= 0 Then
                        lvw.Text = "(" & Format(locid, "000") & ") " & r.ControllerName
                        lvw.Tag = r
                        ' Enum names use underscores for spaces, so SRC_Controller shows as "SRC
                        ' Controller".
                        lvw.SubItems.Add([Enum].GetName(GetType(IMSCore.IMMSEnums.ControllerType_e), r.ControllerType).Replace("_", " "))
                        Select Case r.ControllerType
                            Case IMSCore.IMMSEnums.ControllerType_e.ACC
                                lvw.ImageIndex = 2
                            Case IMSCore.IMMSEnums.ControllerType_e.None
                                lvw.ImageIndex = 3
                            Case IMSCore.IMMSEnums.ControllerType_e.None
                                lvw.ImageIndex = 4
                            Case IMSCore.IMMSEnums.ControllerType_e.None
                                lvw.ImageIndex = 5
                        End Select

                        ' ACC controllers count a flow meter whose type is not None,
                        ' IsETConnected, and each sensor that is typed or has SensorLocation above
                        ' 2. Other controllers count typed sensors only, and an empty sensor list
                        ' shows the no-sensors text.
                        Dim cbit As Integer = 0
                        If TypeOf r Is CoreFramework.ACCController Then
                            If Not r.FlowMeter Is Nothing Then
                                If Not r.FlowMeter.FlowMeterType = IMSCore.IMMSEnums.FlowMeterType_e.None Then cbit += 1
                            End If
                            If r.IsETConnected Then cbit += 1

                            For Each d As CoreFramework.SensorACC In r.Sensors

                                Dim bIS As Boolean = (d.SensorLocation > 2)
                                If Not d.SensorType = IMSCore.IMMSEnums.SensorTypes_e.None Or bIS Then cbit += 1

                            Next
                            If cbit > 0 Then
                                lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0SENSOR_1489"), cbit))
                            Else
                                lvw.SubItems.Add(I18n.GetString("CTLH_NOSENSO_1490"))

                            End If

                        Else
                            If r.Sensors.Count > 0 Then
                                cbit = 0
                                For Each d As CoreFramework.Sensor In r.Sensors
                                    If Not d.SensorType = IMSCore.IMMSEnums.SensorTypes_e.None Then cbit += 1
                                Next
                                If cbit > 0 Then
                                    lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0SENSOR_1489"), cbit))
                                Else
                                    lvw.SubItems.Add(I18n.GetString("CTLH_NOSENSO_1490"))
                                End If
                            Else
                                lvw.SubItems.Add(I18n.GetString("CTLH_NOSENSO_1490"))

                            End If
                        End If

                        ' A controller with no entry, or a count of 0, gets a blank cell. The text
                        ' for a positive count uses a different translation key than the site
                        ' listings.
                        If alarmCountsByControllerDictionary_l.ContainsKey(r.ControllerID) Then
                            ctc = alarmCountsByControllerDictionary_l(r.ControllerID)
                            If ctc = 0 Then
                                lvw.SubItems.Add("")
                            Else
                                lvw.SubItems.Add(String.Format(I18n.GetString("CTLH_0ALARMS_1498"), ctc))
                            End If
                        Else
                            ctc = 0
                            lvw.SubItems.Add("")
                        End If

                        Dim stateString As String

                        ' An off ACC controller with ProgrammableOffDays above 0 shows the
                        ' off-days text with that number, for example 3; other off controllers
                        ' show plain off. A running ACC controller shows its active stations while
                        ' irrigating, idle otherwise, or N/A without ModeAlarms. Other running
                        ' controllers get a blank state.
                        If r.IsOff Then
                            If TypeOf r Is CoreFramework.ACCController Then
                                If CType(r, CoreFramework.ACCController).ProgrammableOffDays > 0 Then
                                    stateString = String.Format(I18n.GetString("CTLH_OFF0DAY_1499"), CType(r, CoreFramework.ACCController).ProgrammableOffDays)
                                Else
                                    stateString = I18n.GetString("EMUL_OFF_148")
                                End If
                            Else
                                stateString = I18n.GetString("EMUL_OFF_148")
                            End If
                            lvw.SubItems.Add(stateString)

                        Else
                            If TypeOf r Is CoreFramework.ACCController Then
                                If Not CType(r, CoreFramework.ACCController).ModeAlarms Is Nothing Then
                                    If CType(r, CoreFramework.ACCController).ModeAlarms.ControllerIsIrrigating Then
                                        stateString = getIrrigatingState(CType(r, CoreFramework.ACCController))
                                    Else
                                        stateString = I18n.GetString("CTLH_IDLE_1494")
                                    End If

                                Else
                                    stateString = I18n.GetString("CTLC_NA_2149")
                                End If
                            Else
                                stateString = ""
                            End If
                            lvw.SubItems.Add(stateString)


                        End If

                        ' Only ACC controllers get the sixth value: yes or no from FCPChanged, or
                        ' N/A when ModeAlarms is Nothing. Other controllers end after the state
                        ' cell.
                        Dim lcString As String = I18n.GetString("CTLC_NA_2149")
                        If TypeOf r Is CoreFramework.ACCController Then
                            If Not CType(r, CoreFramework.ACCController).ModeAlarms Is Nothing Then
                                If CType(r, CoreFramework.ACCController).ModeAlarms.FCPChanged Then
                                    lcString = I18n.GetString("CTLE_YES_1362")
                                Else
                                    lcString = I18n.GetString("CTLE_NO_1363")
                                End If

                            End If
                            lvw.SubItems.Add(lcString)

                        End If

                        ' The row is added only once all its values are in place, unlike the site
                        ' listings, which add the row before filling it.
                        lstItems.Items.Add(lvw)

                        lstItems.SmallImageList = imlSys_Site
                    End If
                End If

            Next

            ' The title becomes the site name. The system's current selection is then highlighted
            ' if one of these rows holds it.
            UltraGroupBox1.Text = a.SiteName
            If Not SystemObject Is Nothing Then
                If Not SystemObject.SelectedObject Is Nothing Then
                    setSelectedObject(SystemObject.SelectedObject)
                End If
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the irrigating state from the controller's last status snapshot: the active-stations
    ''' label, a space, then the station numbers of ActiveList joined by commas. Stations 4 and 7
    ''' give the label followed by "4,7"; an empty list gives the label followed by N/A.
    ''' </summary>
    Private Function getIrrigatingState(ByVal a As CoreFramework.ACCController) As String
        Dim s As String
        Dim iLast As Integer
        Try
            If Not a.LastComStatusSnapshot.ActiveList.Count = 0 Then
                ' The array is sized to the list's count and filled in list order by the running
                ' index iLast.
                Dim sA(a.LastComStatusSnapshot.ActiveList.Count - 1) As String
                For Each b As GenericCommManager.mdlDeclarations.ActiveStationSSGItem In a.LastComStatusSnapshot.ActiveList
                    sA(iLast) = CStr(b.Number)
                    iLast += 1
                Next
                ' Join puts commas between the numbers only, with no trailing comma and no spaces.
                s = I18n.GetString("CTLH_ACTIVES_1525") & " " & Join(sA, ",")
            Else
                s = I18n.GetString("CTLH_ACTIVES_1525") & " " & I18n.GetString("CTLC_NA_2149")
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
        Return s
    End Function

#End Region


    Private Delegate Sub DLBstatic(ByRef a As CoreFramework.CommanderTreenode, ByRef b As CoreFramework.IMMSSystem, ByVal blnSelectNode As Boolean)
    ''' <summary>
    ''' Public entry for listing a system's sites. blnSelectNode defaults to True, so the system's
    ''' selection is restored after the rebuild. ListBoth does its own thread switch.
    ''' </summary>
    Public Sub List(ByRef cmder As CoreFramework.CommanderTreenode, ByRef immsSys As CoreFramework.IMMSSystem, Optional ByVal blnSelectNode As Boolean = True)
        Try
            ListBoth(cmder, immsSys, blnSelectNode)
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub


    Private Delegate Sub DListSite(ByRef cmder As CoreFramework.CommanderTreenode, ByRef immssite As CoreFramework.SiteBase)
    ''' <summary>
    ''' Lists one site's controllers. Unlike the system overload, it has no re-entry guard and no
    ''' check for a Nothing node; the cmder stored here is replaced as soon as the first controller
    ''' row is built.
    ''' </summary>
    Public Sub List(ByRef cmder As CoreFramework.CommanderTreenode, ByRef immssite As CoreFramework.SiteBase)

        Try
            If InvokeRequired Then
                Dim d As New DListSite(AddressOf List)

                Invoke(d, New Object() {cmder, immssite})

            Else
                ' _selectedObject and lastList are set before listing so setupColumns sizes the columns for
                ' this site.
                _selectedObject = immssite

                mCommandSelected = cmder
                lastList = LastList_e.SiteList_e

                ListBoth(immssite)

            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try


    End Sub


#Region "List controllers in a site"
    ''' <summary>
    ''' Fills the sensor description and response for an alarm type by picking a sensor of ctlr.
    ''' Types 1, 129 and 200 read the first sensor, types 2, 130 and 201 the second, and types 3,
    ''' 131 and 202 the third. Example: 130 gives the type text of Sensors(1) followed by " - ". Any
    ''' other type empties sDescrip and leaves sResponse as the caller passed it.
    ''' </summary>
    Public Sub GetAlarmData(ByRef sResponse As String, ByRef sDescrip As String, _
                   ByVal AlarmType As IMSCore.IMMSEnums.EnumAlarmType, _
                  ByVal ctlr As IMSCore.CoreFramework.ControllerBase)
        Try

            Select Case AlarmType
                Case 1, 129, 200
                    sDescrip = IMSCore.IMMSTools.SensorTypeString(ctlr.Sensors(0).SensorType) & " - "
                    ' A sensor whose type text is None gets the response None instead of a
                    ' looked-up response. Option Compare Text makes this check case-insensitive.
                    If sDescrip <> "None - " Then
                        sResponse = SensorResponseString(ctlr.Sensors(0).SensorResponse)
                    Else
                        sResponse = "None"
                    End If

                Case 2, 130, 201
                    sDescrip = IMSCore.IMMSTools.SensorTypeString(ctlr.Sensors(1).SensorType) & " - "
                    If sDescrip <> "None - " Then
                        sResponse = SensorResponseString(ctlr.Sensors(1).SensorResponse)
                    Else
                        sResponse = "None"
                    End If
                Case 3, 131, 202
                    sDescrip = IMSCore.IMMSTools.SensorTypeString(ctlr.Sensors(2).SensorType) & " - "
                    If sDescrip <> "None - " Then
                        sResponse = SensorResponseString(ctlr.Sensors(2).SensorResponse)
                    Else
                        sResponse = "None"
                    End If

                Case Else
                    sDescrip = ""

            End Select
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub


#End Region



#Region "Select Command"
    Private mTypeSel As IMSCore.IMMSEnums.IMMSCommandType_e
    ''' <summary>
    ''' Shared command node. The List methods set it from their cmder, every listing then replaces
    ''' it with a new node per row, and SelectListView writes the double-clicked object into it.
    ''' </summary>
    Private mCommandSelected As CoreFramework.CommanderTreenode

    Public Property CommandSelected() As CoreFramework.CommanderTreenode
        Get
            Return mCommandSelected
        End Get
        Set(ByVal Value As CoreFramework.CommanderTreenode)
            mCommandSelected = Value
        End Set
    End Property

    Public Property TypeSel() As IMSCore.IMMSEnums.IMMSCommandType_e
        Get
            Return mTypeSel
        End Get
        Set(ByVal Value As IMSCore.IMMSEnums.IMMSCommandType_e)
            mTypeSel = Value
        End Set
    End Property

    ''' <summary>
    ''' Finds the first selected row. If its Tag is a controller or a site, it records the matching
    ''' command type, stores the object in the existing mCommandSelected node, and raises
    ''' DoubleclickDisplay. Every listed row was built after a node was assigned, so the node is set
    ''' here unless a List call with no node cleared it afterwards. The node is changed in place, so
    ''' CommandSelected and RefreshAfterClearAlarms see the clicked object afterwards.
    ''' </summary>
    Private Sub SelectListView(ByVal a As Object, ByVal b As System.EventArgs) Handles lstItems.DoubleClick

        Try
            If lstItems.Items.Count = 0 Then Exit Sub
            Dim i As Integer
            For i = 0 To lstItems.Items.Count - 1
                If lstItems.Items(i).Selected Then
                    If TypeOf lstItems.Items(i).Tag Is IMSCore.CoreFramework.ControllerBase Then
                        mTypeSel = IMSCore.IMMSEnums.IMMSCommandType_e.ControllerType
                        mCommandSelected.IMMSItem = CType(lstItems.Items(i).Tag, ControllerEmulation.SharedLib.IIMMSCommander)
                        RaiseEvent DoubleclickDisplay(mTypeSel, mCommandSelected)
                        Exit For
                    ElseIf TypeOf lstItems.Items(i).Tag Is IMSCore.CoreFramework.SiteBase Then
                        mTypeSel = IMSCore.IMMSEnums.IMMSCommandType_e.SiteType
                        mCommandSelected.IMMSItem = CType(lstItems.Items(i).Tag, ControllerEmulation.SharedLib.IIMMSCommander)
                        RaiseEvent DoubleclickDisplay(mTypeSel, mCommandSelected)
                        Exit For

                    End If

                End If
            Next

        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region


#Region "GenericGannt"

    ''' <summary>
    ''' bRunning stops SetupGannt from re-entering itself. sendAgain starts as True and is cleared
    ''' when the first SetupGannt call finishes.
    ''' </summary>
    Private bRunning As Boolean
    Private sendAgain As Boolean = True

    ''' <summary>
    ''' Only a controller selection fills the emulator display: the items column is bound to the
    ''' controller, and its Emulator is loaded with argument 1. Any other selection leaves the
    ''' display as it was.
    ''' </summary>
    Private Sub RefreshSelectedGannt()
        Try
            If Not _selectedObject Is Nothing AndAlso TypeOf _selectedObject Is CoreFramework.ControllerBase Then
                Dim ctlr As CoreFramework.ControllerBase = CType(_selectedObject, CoreFramework.ControllerBase)
                Me.EmuDisplayItemsColumn1.Controller = ctlr
                Me.EmuDisplay1.PopulateDatabase(ctlr.Emulator, 1)
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub RefreshSelectedGanntSafe()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ParameterlessDelegate(AddressOf RefreshSelectedGanntSafe))
                Exit Sub
            End If
            RefreshSelectedGannt()
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the emulator display for the given controller regardless of the current selection and
    ''' does not change the panel's visibility. A call from another thread is sent to the UI thread.
    ''' </summary>
    Public Sub RefreshGannt(ByVal ctlr As CoreFramework.ControllerBase)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SingleParameterDelegate(AddressOf RefreshGannt), ctlr)
            Else
                Me.EmuDisplayItemsColumn1.Controller = ctlr
                Me.EmuDisplay1.PopulateDatabase(ctlr.Emulator, 1)
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Hides the emulator panel without any thread switch; the callers shown here are tab-change
    ''' handlers running on the UI thread.
    ''' </summary>
    Public Sub HideGantt()
        Try

            If Me.pnlBrivanixDisplay.Visible = True Then Me.pnlBrivanixDisplay.Visible = False
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

    End Sub
    Private Delegate Sub SGDeleg()
    ''' <summary>
    ''' Shows and fills the emulator panel when _selectedObject is a controller, and hides it
    ''' otherwise. sendAgain is cleared in Finally after the first call, so only the very first call
    ''' can refresh twice. If that first call sees a controller, the display is loaded twice. If it
    ''' sees a site or Nothing, no later call ever does the second load.
    ''' </summary>
    Public Sub SetupGannt()
        Try
            If Me.InvokeRequired Then
                Dim d As New SGDeleg(AddressOf SetupGannt)
                Me.Invoke(d)
            Else
                ' Skips this call while another SetupGannt run is active.
                If bRunning Then Exit Sub
                bRunning = True
                If Not _selectedObject Is Nothing Then
                    If TypeOf _selectedObject Is CoreFramework.ControllerBase Then
                        Me.pnlBrivanixDisplay.Visible = True
                        RefreshSelectedGannt()

                        If sendAgain Then RefreshSelectedGannt()

                    Else
                        Me.pnlBrivanixDisplay.Visible = False
                    End If

                Else
                    Me.pnlBrivanixDisplay.Visible = False
                End If
            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)

        Finally
            bRunning = False
            sendAgain = False
        End Try

    End Sub


#End Region


#Region "Objects Controlled"

    Private Delegate Sub SelectionDelegate(ByVal selObj As ISystemDevice)

    ''' <summary>
    ''' Highlights the row whose Tag is the very same object as a, comparing references, so a
    ''' separately loaded object with equal data does not match. It selects, focuses and scrolls to
    ''' the first such row and stops. Selecting the row raises SelectedIndexChanged, which runs
    ''' SelectLV and, through it, SelectionChanged. An empty list, Nothing or no match changes
    ''' nothing.
    ''' </summary>
    Private Sub setSelectedObject(ByVal a As ISystemDevice)
        Try
            If InvokeRequired Then
                Dim d As New SelectionDelegate(AddressOf setSelectedObject)
                Invoke(d, New Object() {a})
            Else
                If lstItems.Items.Count > 0 Then

                    If a Is Nothing Then Exit Sub

                    For Each l As ListViewItem In lstItems.Items
                        If Not l.Tag Is Nothing Then
                            If l.Tag Is a Then

                                l.Selected = True
                                l.Focused = True
                                lstItems.EnsureVisible(l.Index)

                                Exit Sub
                            End If
                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

    End Sub


    ''' <summary>
    ''' The status panel asks for its last selection to be highlighted again. The second argument is
    ''' cast to ISystemDevice, and a value of another type makes the cast fail into mHandler.
    ''' </summary>
    Private Sub setSelectedObject(ByVal a As Object, ByVal b As Object) Handles CtlHomeScreenStatusPanel1.ReselectLastSelected
        Try

            setSelectedObject(CType(b, ISystemDevice))
        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region


#Region "TabControl Manipulation"


    ''' <summary>
    ''' When the listener hides itself, the first tab is selected. The switch is still subject to
    ''' the ActiveTabChanging check, which blocks switches while communicating.
    ''' </summary>
    Private Sub tabToTree(ByVal a As Object) Handles CtlListener1.HideControl
        Try
            UltraTabControl1.SelectedTab = UltraTabControl1.Tabs(0)

        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the emulator panel in step with the tabs. The map tab hides it, the SiteView tab shows
    ''' it through SetupGannt only for a controller selection, and the Communication tab leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub UltraTabControl1_ActiveTabChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles UltraTabControl1.ActiveTabChanged
        Try

            If e.Tab.Key = "Site Map View" Then
                Me.HideGantt()
            ElseIf e.Tab.Key = "SiteView" Then
                If Not Me.SelectedObject Is Nothing Then
                    If TypeOf Me.SelectedObject Is CoreFramework.ControllerBase Then
                        Me.SetupGannt()
                    Else
                        Me.HideGantt()
                    End If
                Else
                    Me.HideGantt()
                End If
            End If

        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks every tab switch while the system is communicating, including switches made in code
    ''' by SetActiveTab and tabToTree. With no system set, switches are allowed.
    ''' </summary>
    Private Sub UltraTabControl1_ActiveTabChanging(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangingEventArgs) Handles UltraTabControl1.ActiveTabChanging
        Try
            If SystemObject Is Nothing Then Exit Sub
            If SystemObject.IsCommunicating Then

                e.Cancel = True
                Exit Sub
            End If

        Catch ex As Exception
            mHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region


End Class
