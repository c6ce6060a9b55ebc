Option Explicit On
Imports ControllerEmulation
Imports GenericCommManager
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports IMSCore.IMMSSQLDBAccess
Imports L337Toolkit

Namespace CoreFramework


''' <summary>
''' One instance stands for the whole system. As an ISystemDevice it reports SystemID as its device
''' ID and UNDEFINED as its type. As the map library's central database it looks up sites and
''' controllers by key and builds the map context menus. As an IDataObject it reads itself from and
''' writes itself to the database.
''' </summary>
Public Class IMMSSystem
    Implements IIMMSCommander
    Implements GenericCommManager.mdlDeclarations.ISystemDevice
    Implements IVerify
    Implements ControllerEmulation.IETSystem
    Implements ControllerEmulation.SharedLib.IDataObject
    Implements IFenlazoCentralDatabase
    Implements IMapReference
    ''' <summary>
    ''' Created empty along with the instance and exposed through Alerts. The setter accepts any
    ''' value, including Nothing.
    ''' </summary>
    Private m_Alerts As New Alerts
    Public ControllerEmuDelegate As IMMSDelegates.ControllerEmulatorDelegate
    Public SaveMapsAfterDBLoad As Boolean
    ''' <summary>
    ''' Raised from ComMGR_CommStatusChange after IsCommunicating has been updated. The sender is
    ''' this system, not the communication manager.
    ''' </summary>
    Public Event CommStatusChange(ByVal sender As Object, ByVal blnActive As Boolean)
    ''' <summary>
    ''' Relaying this event does not store the report and does not update LastCommReport.
    ''' WriteCommReportToDB is the member that writes a report to the database.
    ''' </summary>
    Public Event PostLastCommReport(ByVal sender As Object, ByVal comRPT As GenericCommManager.mdlDeclarations.CommTransmissionReport)
    ''' <summary>
    ''' Unlike most of the relayed events, this one passes the communication manager's sender
    ''' through unchanged instead of this system.
    ''' </summary>
    Public Event CommFinished(ByVal sender As Object)
    Public Event RefreshProgramHeader(ByVal sender As Object) 'AddHandler to update program info
    Public Event DBLoaded(ByVal sender As Object) 'Added to notify forms that DB is now loaded
    Public Event DBLoading(ByVal sender As Object) 'Added to notify forms that DB is now loading
    Public Event DBSaved(ByVal sender As Object) 'Added to notify forms that DB is now saved
    Public Event EnableDisablePrintButton(ByVal sender As Object, ByVal blnEnabled As Boolean)
    ''' <summary>
    ''' Like CommFinished, this event carries the manager's sender rather than this system, together
    ''' with the data object and column layout it posted for printing.
    ''' </summary>
    Public Event PrintReport(ByVal sender As Object, ByVal dataObj As Object, ByVal colMaps As ControllerEmulation.ColInfoCollection)
    Public Event PostGUIStatus(ByVal sender As Object, ByVal status As GenericCommManager.mdlDeclarations.GuiStatus)
    Public Event CommStarting(ByVal sender As Object)
    Public Event PostCommListenerItem(ByVal sender As Object, ByVal cli As GenericCommManager.mdlDeclarations.CommListenerItem, ByVal csa As GenericCommManager.mdlDeclarations.CommServerActivityType_e)
    Public Event SignalGuiEnabled(ByVal sender As Object, ByVal blnVal As Boolean)
    Public Event UnitsChanged(ByVal sender As Object)
    Public Event LanguageChanged(ByVal sender As Object)
    ''' <summary>
    ''' This event carries the selected device, not this system. SelectedObject raises it only when
    ''' a selection is set outside a database load.
    ''' </summary>
    Public Event SelectionChanged(ByVal selObj As GenericCommManager.mdlDeclarations.ISystemDevice)
    ''' <summary>
    ''' The Signal methods wrap RaiseEvent so that an exception thrown by a handler goes to
    ''' UnexpectedExceptionHandler instead of reaching the caller. Handlers that come after the
    ''' failing one in the invocation list are not run for that raise.
    ''' </summary>
    Public Sub SignalMapLinkerRefresh()
        Try
            RaiseEvent RefreshMapLinks(Me)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Asks listeners to redraw the map. Handler failures are reported the same way as in
    ''' SignalMapLinkerRefresh.
    ''' </summary>
    Public Sub SignalMapRefresh()
        Try
            RaiseEvent MapRefresh(Me)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub
    Public Event SaveDatabase(ByVal sender As Object)
    Public Event SavedAs(ByVal sender As Object, ByVal oldName As String, ByVal newName As String)
    Public Event MapDBActivated(ByVal sender As Object, ByVal db As Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB)
    Public Event RefreshMapLinks(ByVal sender As Object)
    Public Event MapToolbarChanged(ByVal sender As Object, ByVal tbe As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry)
    Public Event MapRefresh(ByVal sender As Object)
    ''' <summary>
    ''' Passes the activated map database object straight to MapDBActivated listeners. This system
    ''' does not store it.
    ''' </summary>
    Public Sub SignalMapDBActivated(ByVal db As Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB)
        Try
            RaiseEvent MapDBActivated(Me, db)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Relays a map toolbar entry change to listeners. Handler failures are reported, not rethrown.
    ''' </summary>
    Public Sub SignalMapToolbarChanged(ByVal tbe As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMToolbarEntry)
        Try
            RaiseEvent MapToolbarChanged(Me, tbe)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises SignalGuiEnabled with the given flag, so listening forms can enable or disable their
    ''' controls together.
    ''' </summary>
    Public Sub SignalGuiEnabledRaiser(ByVal blnEnabled As Boolean)
        Try
            RaiseEvent SignalGuiEnabled(Me, blnEnabled)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Scans PlantsObj for the first plant whose Name equals the localized text for the
    ''' IMMS_FULLET_2194 key. It returns Nothing when no plant matches or the collection is empty.
    ''' It also returns Nothing when PlantsObj is Nothing, because the resulting
    ''' NullReferenceException falls into the empty Catch.
    ''' </summary>
    Public Function GetFULLETPlant() As Plant
        Dim p As Plant
        Try
            If PlantsObj.Count > 0 Then
                For Each p1 As Plant In PlantsObj
                    ' String.Compare with two arguments is culture-aware and case-sensitive, so a
                    ' plant whose name differs from the localized text only in letter case does
                    ' not match.
                    If String.Compare(p1.Name, I18n.GetString("IMMS_FULLET_2194")) = 0 Then
                        p = p1
                        ' Exit For makes the first match win when several plants carry the same
                        ' name.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
        Return p
    End Function

    ''' <summary>
    ''' Clears the ET source list on every site through the IETSite interface. If a site does not
    ''' implement IETSite, the cast throws InvalidCastException. The empty Catch swallows it, and
    ''' the sites after that one keep their sources.
    ''' </summary>
    Public Sub ClearETSiteETSources() Implements ControllerEmulation.IETSystem.ClearETSiteETSources
        Try
            For Each siteobj As SiteBase In SystemSites
                CType(siteobj, ControllerEmulation.IETSite).ETSources.Clear()
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private m_intSyncIntervalFactor As Integer
    ''' <summary>
    ''' Clamps the stored factor to the range 1 to 30 before it is used. For example, 0 or -5
    ''' becomes 1, 45 becomes 30, and 12 stays 12.
    ''' </summary>
    Public Property SyncIntervalFactor() As Integer
        Get
            Return m_intSyncIntervalFactor
        End Get
        Set(ByVal value As Integer)
            If value <= 0 Then value = 1
            If value > 30 Then value = 30
            m_intSyncIntervalFactor = value
            ' The clamped value is stored even when no communication manager or task manager is
            ' assigned, but it is then not forwarded. Assigning ComMGR later does not copy it into
            ' the task manager.
            Try
                If ComMGR IsNot Nothing AndAlso ComMGR.TaskMGR IsNot Nothing Then
                    ComMGR.TaskMGR.SyncIntervalFactor = value
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property
    'Retains Custom Sync information from the DB
    Private m_CustomSyncMGR As GenericCommManager.mdlDeclarations.CustomSynchMGR
    ''' <summary>
    ''' Holds the custom sync data read from the database. This class only stores and returns it.
    ''' </summary>
    Public Property CustomSyncMGR() As GenericCommManager.mdlDeclarations.CustomSynchMGR
        Get
            Return m_CustomSyncMGR
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.CustomSynchMGR)
            m_CustomSyncMGR = value
        End Set
    End Property

    Dim m_intBaudRateFromRegistry As Integer
    Private m_objPlants As Plants
    ''' <summary>
    ''' PlantsObj can be Nothing. GetFULLETPlant absorbs that in its Catch, and both save methods
    ''' test for it. RefreshFromDB calls Clear on it: with Nothing, that call throws before
    ''' GetSystem runs, and the sites, notes and windows have already been emptied.
    ''' </summary>
    Public Property PlantsObj() As Plants
        Get
            Return m_objPlants
        End Get
        Set(ByVal value As Plants)
            m_objPlants = value
            If value Is Nothing Then
            End If
        End Set
    End Property
    Private m_historicalEventsConverted As New HistoricalEventsColl
    ''' <summary>
    ''' Plain storage for converted historical events. This class never fills it.
    ''' </summary>
    Public Property HistoricalEventsConverted() As HistoricalEventsColl
        Get
            Return m_historicalEventsConverted
        End Get
        Set(ByVal value As HistoricalEventsColl)
            m_historicalEventsConverted = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the Signal methods, this one swallows a handler exception silently, with nothing
    ''' reported.
    ''' </summary>
    Public Sub SetGuiStatus(ByVal st As GenericCommManager.mdlDeclarations.GuiStatus)
        Try
            RaiseEvent PostGUIStatus(Me, st)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Raises SaveDatabase so that a listener can perform the save. The function's result is never
    ''' assigned, so callers receive False no matter what the listener does.
    ''' </summary>
    Public Function Save() As Boolean
        Try
            RaiseEvent SaveDatabase(Me)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function

    Public Property BaudRateFromRegistry() As Integer
        Get
            Return m_intBaudRateFromRegistry
        End Get
        Set(ByVal value As Integer)
            m_intBaudRateFromRegistry = value
        End Set
    End Property
    Dim m_datBackupTime As Date
    ''' <summary>
    ''' Each persisted setting follows this pattern: store the value, then mark the system Modified
    ''' unless a load is running. Values set by the loader therefore do not make a freshly read
    ''' system look changed.
    ''' </summary>
    Public Property BackupTime() As Date
        Get
            Return m_datBackupTime
        End Get
        Set(ByVal value As Date)
            m_datBackupTime = value
            ' IsLoading is read as a shared member of LoadStatusManager. The check therefore
            ' reflects the global load state, not the instance held in MainDBStatus.
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property
    Dim m_blnGetFlowTotalsAtAlarmSync As Boolean
    ''' <summary>
    ''' Stored and dirtied like BackupTime. This class does not read it during any sync.
    ''' </summary>
    Public Property GetFlowTotalsAtAlarmSync() As Boolean
        Get
            Return m_blnGetFlowTotalsAtAlarmSync
        End Get
        Set(ByVal value As Boolean)
            m_blnGetFlowTotalsAtAlarmSync = value
            If ControllerEmulation.SharedLib.LoadStatusManager.IsLoading = False Then
                DataStatus = SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the MapURI of the first map flagged IsRootMap, or an empty string when no map is
    ''' flagged. If Maps is Nothing, the empty Catch leaves the result as Nothing instead of an
    ''' empty string.
    ''' </summary>
    Public Function GetRootMapURI() As String
        Dim rtnidbMap As String
        Try
            'Maps
            For Each r As SMMapReference In Maps
                If r.IsRootMap Then
                    rtnidbMap = r.MapURI
                    Return rtnidbMap
                End If
            Next
            rtnidbMap = ""
        Catch ex As Exception

        End Try
        Return rtnidbMap
    End Function

    ''' <summary>
    ''' Writes one comm report through a connection it opens itself from the application's current
    ''' connection string. It returns False when Open fails. On the success path the result is never
    ''' set, so the function also returns False there, and callers cannot use the result to tell
    ''' whether the write happened.
    ''' </summary>
    Public Function WriteCommReportToDB(ByVal comRPT As GenericCommManager.mdlDeclarations.CommTransmissionReport) As Boolean
        Try
            Using conn As SqlClient.SqlConnection = New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                Try
                    If conn.State <> ConnectionState.Open Then
                        Try
                            conn.Open()
                        Catch ex As Exception
                            Return False
                        End Try
                    End If
                    If TypeOf conn Is SqlConnection Then
                        ' Errors from AddCommReports are reported through
                        ' UnexpectedExceptionHandler. The Close below still runs afterwards.
                        IMMSSQL2005DBAccess.AddCommReports(conn, comRPT)
                    End If
                Catch ex As Exception
                    Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
                    uEx.HandleException(ex, True)
                End Try
                ' Close sits in its own Try so that a failure while closing is ignored. The Using
                ' block disposes the connection in either case.
                Try
                    conn.Close()
                Catch ex As Exception

                End Try
            End Using

        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function
    'Added to fix bug in Treeview navigation of Mainline

    Dim m_tvSelection As CommanderTreenode
    ''' <summary>
    ''' GetSelectedLinkable reads IMMSItem from this node. While the node is Nothing, that method
    ''' returns Nothing through its empty Catch.
    ''' </summary>
    Public Property TreeviewSelection() As CommanderTreenode
        Get
            Return m_tvSelection
        End Get
        Set(ByVal value As CommanderTreenode)
            m_tvSelection = value
        End Set
    End Property

    Dim m_objLastCommDevice As GenericCommManager.mdlDeclarations.ISystemDevice
    Public Property LastCommDevice() As GenericCommManager.mdlDeclarations.ISystemDevice
        Get
            Return m_objLastCommDevice
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.ISystemDevice)
            m_objLastCommDevice = value
        End Set
    End Property
    'this sub was put in temporarily while refactoring is in process
    Public Sub RaiseSelectionChangedEvent(ByVal selObj As GenericCommManager.mdlDeclarations.ISystemDevice)
        RaiseEvent SelectionChanged(m_objSelectedObject)
    End Sub
    Dim m_objSelectedObject As GenericCommManager.mdlDeclarations.ISystemDevice
    ''' <summary>
    ''' Assigning the same object again still raises SelectionChanged, because no equality check is
    ''' made.
    ''' </summary>
    Public Property SelectedObject() As GenericCommManager.mdlDeclarations.ISystemDevice
        Get
            Return m_objSelectedObject
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.ISystemDevice)
            m_objSelectedObject = value
            ' While a load is in progress, the new selection is stored without raising
            ' SelectionChanged.
            If SharedLib.LoadStatusManager.IsLoading = False Then RaiseSelectionChangedEvent(m_objSelectedObject)
        End Set
    End Property

    ''' <summary>
    ''' There is no Try here, so an exception thrown by a handler propagates to the caller.
    ''' </summary>
    Public Sub SetPrintButtonState(ByVal blnEnabled As Boolean)
        RaiseEvent EnableDisablePrintButton(Me, blnEnabled)
    End Sub

    'Lets forms report as we process whether the
    'Db is currently loading and where it is at.
    Private Shared m_dbLoadingStatus As SharedLib.LoadStatusManager = New SharedLib.LoadStatusManager()
    ''' <summary>
    ''' The instance is shared by every IMMSSystem, so replacing it affects all of them. The setters
    ''' in this class do not consult this object; they call LoadStatusManager.IsLoading on the type
    ''' itself.
    ''' </summary>
    Public Shared Property MainDBStatus() As SharedLib.LoadStatusManager
        Get
            Return m_dbLoadingStatus
        End Get
        Set(ByVal Value As SharedLib.LoadStatusManager)
            m_dbLoadingStatus = Value
        End Set
    End Property
    Dim m_fltFlowTotals() As Single
    ''' <summary>
    ''' Returns and stores the array reference itself, not a copy. A caller that changes elements
    ''' therefore changes the system's own totals.
    ''' </summary>
    Public Property FlowTotals() As Single()
        Get
            Return m_fltFlowTotals
        End Get
        Set(ByVal value As Single())
            m_fltFlowTotals = value
        End Set
    End Property
    Dim m_fltFlowTotals_OtherDay() As Single
    ''' <summary>
    ''' Shares its array reference with callers in the same way as FlowTotals.
    ''' </summary>
    Public Property FlowTotalsOtherDay() As Single()
        Get
            Return m_fltFlowTotals_OtherDay
        End Get
        Set(ByVal value As Single())
            m_fltFlowTotals_OtherDay = value
        End Set
    End Property
    ''' <summary>
    ''' Only raises DBLoaded. It does not set IsLoaded, which callers maintain separately.
    ''' </summary>
    Public Sub ReactToDBOpen()
        Try
            RaiseEvent DBLoaded(Me)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub
    ' The lowest controller address, as a new Settings.xml holds it: the system screen takes 1 to 999.
    Dim m_intHardwireTestAddress As Integer = 1
    ''' <summary>
    ''' The setter stores any value without checking it. Before any assignment the value is 1.
    ''' </summary>
    Public Property ACCHardwireTestAddress() As Integer
        Get
            Return m_intHardwireTestAddress
        End Get
        Set(ByVal value As Integer)
            m_intHardwireTestAddress = value
        End Set
    End Property
    Dim m_collLegacyCommReports As New GenericCommManager.mdlDeclarations.CommTransmissionReports
    ''' <summary>
    ''' LegacyCommReports, ACCCommReports and MixedCommCommReports are three separate collections,
    ''' each created empty with the instance. Nothing in this class adds reports to them.
    ''' </summary>
    Public Property LegacyCommReports() As GenericCommManager.mdlDeclarations.CommTransmissionReports
        Get
            Return m_collLegacyCommReports
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.CommTransmissionReports)
            m_collLegacyCommReports = value
        End Set
    End Property
    Dim m_collACCCommReports As New GenericCommManager.mdlDeclarations.CommTransmissionReports
    Public Property ACCCommReports() As GenericCommManager.mdlDeclarations.CommTransmissionReports
        Get
            Return m_collACCCommReports
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.CommTransmissionReports)
            m_collACCCommReports = value
        End Set
    End Property

    Dim m_collMixedCommCommReports As New GenericCommManager.mdlDeclarations.CommTransmissionReports
    Public Property MixedCommCommReports() As GenericCommManager.mdlDeclarations.CommTransmissionReports
        Get
            Return m_collMixedCommCommReports
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.CommTransmissionReports)
            m_collMixedCommCommReports = value
        End Set
    End Property

    Dim m_latestCommReport As GenericCommManager.mdlDeclarations.CommTransmissionReport
    ''' <summary>
    ''' ComMGR_PostLastCommReport does not update this property; it only relays the report to
    ''' listeners.
    ''' </summary>
    Public Property LastCommReport() As GenericCommManager.mdlDeclarations.CommTransmissionReport
        Get
            Return m_latestCommReport
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.CommTransmissionReport)
            m_latestCommReport = value
        End Set
    End Property

    Dim m_lastComStatusSnapShot As New GenericCommManager.mdlDeclarations.ComStatusSnapShotForSystem
    ''' <summary>
    ''' Starts as an empty snapshot object. This class only stores and returns it.
    ''' </summary>
    Public Property LastComStatusSnapShot() As GenericCommManager.mdlDeclarations.ComStatusSnapShotForSystem
        Get
            Return m_lastComStatusSnapShot
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.ComStatusSnapShotForSystem)
            m_lastComStatusSnapShot = value
        End Set
    End Property
    'Added to support reporting mixed comm retrieve

    Public Function GetControllerByID(ByVal iID As Integer) As ControllerBase
        Try
            For Each s As SiteBase In Me.SystemSites
                For Each ctrlr As ControllerBase In CType(s, SiteBase).SiteControllers
                    If ctrlr.ControllerID = iID Then Return ctrlr
                Next
            Next
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function

    'Added in response to a change request for SCC.
    'It deals with re-implementing the max site limit in the system. 
    'A "SystemSites(0).SiteType = 0" is assumed acceptable safety measure
    Public Function GetSiteCount(ByVal iSiteType As Integer) As Short
        Dim iCount As Short
        Try
            If iSiteType = 1 Then
                For Each s As SiteBase In Me.SystemSites
                    If TypeOf s Is SiteACC Then
                        iCount += 1
                    End If
                Next
            ElseIf iSiteType = 2 Then
                For Each s As SiteBase In Me.SystemSites
                    If TypeOf s Is SiteConventional Then
                        iCount += 1
                    End If
                Next
            Else
                ' Count is narrowed to Short on return. A count above 32767 would overflow, land
                ' in the empty Catch and give 0.
                Return Me.SystemSites.Count
            End If
            Return iCount
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns True only when some ACC site holds an ACCController that has a real controller type
    ''' and is not marked Deleted. ACC sites that hold only placeholder or deleted controllers do
    ''' not count. Unlike HasACCControllers, this method does not check CommEnabled.
    ''' </summary>
    Public Function HasAtLeastOneACC() As Boolean
        Try
            For Each obj As SiteBase In SystemSites
                If TypeOf obj Is SiteACC Then
                    Dim acc As SiteACC = obj
                    ' The loop variable is typed ACCController, so a non-ACC controller inside an
                    ' ACC site throws InvalidCastException. The empty Catch then returns False,
                    ' even if a later site would have matched.
                    For Each ctlr As ACCController In obj.SiteControllers
                        If ctlr.ControllerType <> IMMSEnums.ControllerType_e.No_Controller AndAlso ctlr.DataStatus <> SharedLib.DataStatus_e.Deleted Then
                            Return True
                        End If
                    Next
                End If
            Next
            Return False
        Catch ex As Exception

        End Try
    End Function
    'Retrieves the count of controllers of conventional or site con type.
    Public Function GetTotalControllerCount(ByVal iCtType As Byte) As Short
        Dim cCount As Short
        Dim s As SiteBase
        Dim c As ControllerBase
        Try
            For Each s In Me.SystemSites
                'note that controllers are used directly off the site here so that we pick
                'up both typed and typeless hardwire controllers alike.
                For Each c In s.SiteControllers
                    Select Case iCtType
                        Case IMMSEnums.ControllerType_e.ACC_Controller
                            If TypeOf c Is ACCController AndAlso c.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then cCount += 1
                        Case IMMSEnums.ControllerType_e.Other
                            If TypeOf c Is BController AndAlso c.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then cCount += 1
                        Case Else
                            If c.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then cCount += 1
                    End Select
                Next
            Next
            Return cCount
        Catch myEx As Exception
        End Try
    End Function
    'Asks listeners to refresh the program header.
    Public Sub UpdateProgramHeader()
        Try
            RaiseEvent RefreshProgramHeader(Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handler exceptions are swallowed here without being reported, unlike the map Signal methods.
    ''' </summary>
    Public Sub SignalUnitsChange()
        Try
            RaiseEvent UnitsChanged(Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Passes the old and new database names to SavedAs listeners. Handler failures are swallowed.
    ''' </summary>
    Public Sub SignalSavedAs(ByVal olddbName As String, ByVal newdbName As String)
        Try
            RaiseEvent SavedAs(Me, olddbName, newdbName)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The sender parameter is not used. DBLoading always carries this system as its sender.
    ''' </summary>
    Public Sub SignalDBLoading(ByVal sender As Object)
        Try
            RaiseEvent DBLoading(Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Raises LanguageChanged so that forms can reload their localized text. Handler failures are
    ''' swallowed.
    ''' </summary>
    Public Sub SignalLanguageChange()
        Try
            RaiseEvent LanguageChanged(Me)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so the Handles _comMGR methods below attach to whichever manager is
    ''' assigned through ComMGR. Assigning a new manager detaches them from the previous one.
    ''' </summary>
    Private WithEvents _comMGR As GenericCommManager.CommunicationManager
    Public Property ComMGR() As GenericCommManager.CommunicationManager
        Get
            Return _comMGR
        End Get
        Set(ByVal value As GenericCommManager.CommunicationManager)
            _comMGR = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when any ACC site has at least one controller entry, whatever that controller's
    ''' type or status. It returns False otherwise, including after a reported exception.
    ''' </summary>
    Public Function CanEnterRetrieveMode() As Boolean
        Try
            For Each s As SiteBase In SystemSites
                If TypeOf s Is SiteACC AndAlso s.SiteControllers.Count > 0 Then
                    Return True
                End If
            Next
        Catch myex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            Call uEx.HandleException(myex, True)
        End Try
    End Function

    ''' <summary>
    ''' Reads the application-wide current connection string on each call, so it follows any change
    ''' made through ApplicationFeaturesManager. WriteToDB and WriteCommReportToDB open connections
    ''' from the same string.
    ''' </summary>
    Public ReadOnly Property ConnectionString() As String
        Get
            Try
                Return GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString
            Catch ex As Exception
                Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
                Call uEx.HandleException(ex, True)
            End Try
        End Get
    End Property

    Dim m_objSQLConnectionBuilder As SqlConnectionStringBuilder
    ''' <summary>
    ''' Only stored. WriteToDB does not use this builder; it builds connections from
    ''' CurrentConnectionString.
    ''' </summary>
    Public Property SQLConnectionStringBuilder() As SqlConnectionStringBuilder
        Get
            Return m_objSQLConnectionBuilder
        End Get
        Set(ByVal value As SqlConnectionStringBuilder)
            m_objSQLConnectionBuilder = value
        End Set
    End Property

    Dim m_objOLEConnectionBuilder As OleDbConnectionStringBuilder
    ''' <summary>
    ''' Only stored, like SQLConnectionStringBuilder. The OLE DB path of WriteToDB also uses
    ''' CurrentConnectionString.
    ''' </summary>
    Public Property OLEDBConnectionStringBuilder() As OleDbConnectionStringBuilder
        Get
            Return m_objOLEConnectionBuilder
        End Get
        Set(ByVal value As OleDbConnectionStringBuilder)
            m_objOLEConnectionBuilder = value
        End Set
    End Property
    Dim m_colAnalysisParams As New AnalysisParams
    ''' <summary>
    ''' Created empty with the instance. This class only stores and returns it.
    ''' </summary>
    Public Property AnalysisParameters() As AnalysisParams
        Get
            Return m_colAnalysisParams
        End Get
        Set(ByVal value As AnalysisParams)
            m_colAnalysisParams = value
        End Set
    End Property

    Dim m_eWaterFlowUnit As ControllerEmulation.FlowUnit_e
    ''' <summary>
    ''' GetFlowUnits returns this value, and Ver_WaterFlow uses it to choose its conversion factor.
    ''' Changing it outside a load marks the system Modified.
    ''' </summary>
    Public Property WaterFlowUnit() As ControllerEmulation.FlowUnit_e Implements ControllerEmulation.IETSystem.WaterFlowUnit
        Get
            Return m_eWaterFlowUnit
        End Get
        Set(ByVal value As ControllerEmulation.FlowUnit_e)
            m_eWaterFlowUnit = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property

    Dim m_strDatabasePath As String
    ''' <summary>
    ''' Written by SetDatabasePath. Unlike most settings, changing it does not mark the system
    ''' Modified.
    ''' </summary>
    Public Property DatabasePath() As String
        Get
            Return m_strDatabasePath
        End Get
        Set(ByVal value As String)
            m_strDatabasePath = value
        End Set
    End Property

    Dim m_Notes As New Notes
    Public Property NotesList() As Notes
        Get
            Return m_Notes
        End Get
        Set(ByVal value As Notes)
            m_Notes = value
        End Set
    End Property

    Dim m_OffDates As OffDates
    Public Property OffDatesList() As OffDates
        Get
            Return m_OffDates
        End Get
        Set(ByVal value As OffDates)
            m_OffDates = value
        End Set
    End Property

    Public Sub Navigate(ByVal selobj As GenericCommManager.mdlDeclarations.ISystemDevice)

    End Sub

    ''' <summary>
    ''' The array has ACCFlowTotals_tt_e + 1 slots, for indices 0 through that enum value. A
    ''' TableType outside that range makes the indexer throw IndexOutOfRangeException.
    ''' </summary>
    Private m_arNextIDs(IMMSEnums.TableType.ACCFlowTotals_tt_e) As Integer
    ''' <summary>
    ''' The array is indexed by the TableType value and holds one next ID for every TableType.
    ''' </summary>
    Default Public Property NextID(ByVal tt As IMMSEnums.TableType) As Integer
        Get
            ' As the Default property, this lets callers write sys(tt) as shorthand for
            ' sys.NextID(tt).
            Return m_arNextIDs(tt)
        End Get
        Set(ByVal sNextID As Integer)
            m_arNextIDs(tt) = sNextID
        End Set
    End Property
    Dim m_intACCHardwirePort As GenericCommManager.mdlShared.CommPort_e
    ''' <summary>
    ''' ACCHardwirePort, CCCPort and ModemPort store a port choice and mark the system Modified
    ''' outside a load. None of them reconfigures the communication manager here.
    ''' </summary>
    Public Property ACCHardwirePort() As GenericCommManager.mdlShared.CommPort_e
        Get
            Return m_intACCHardwirePort
        End Get
        Set(ByVal value As GenericCommManager.mdlShared.CommPort_e)
            m_intACCHardwirePort = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property
    Dim m_intCCCPort As GenericCommManager.mdlShared.CommPort_e
    Public Property CCCPort() As GenericCommManager.mdlShared.CommPort_e
        Get
            Return m_intCCCPort
        End Get
        Set(ByVal value As GenericCommManager.mdlShared.CommPort_e)
            m_intCCCPort = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property
    'set by the pointer to the systemmaps
    Dim m_objMaps As New SMMapReferences
    ''' <summary>
    ''' Maps drive GetRootMapURI, MapReference, GetMapURI and the map writes in SaveMaps, SaveToSQL
    ''' and SaveToOleDb. Each of those writes acts on the map's own DataStatus.
    ''' </summary>
    Public Property Maps() As SMMapReferences
        Get
            Return m_objMaps
        End Get
        Set(ByVal value As SMMapReferences)
            m_objMaps = value
        End Set
    End Property
    Dim m_strLastRootMapURI As String
    ''' <summary>
    ''' Plain storage. GetRootMapURI does not consult it.
    ''' </summary>
    Public Property LastRootMapURI() As String
        Get
            Return m_strLastRootMapURI
        End Get
        Set(ByVal value As String)
            m_strLastRootMapURI = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the first map flagged as root, so when several maps carry the flag the earlier one
    ''' wins. It has no Try, so a Maps collection set to Nothing throws to the caller, whereas
    ''' GetRootMapURI absorbs that case.
    ''' </summary>
    Public ReadOnly Property MapReference() As SMMapReference
        Get
            For Each mapRef As SMMapReference In m_objMaps
                If mapRef.IsRootMap Then Return mapRef
            Next
            Return Nothing
        End Get
    End Property

    Dim m_intModemPort As GenericCommManager.mdlShared.CommPort_e
    Public Property ModemPort() As GenericCommManager.mdlShared.CommPort_e
        Get
            Return m_intModemPort
        End Get
        Set(ByVal value As GenericCommManager.mdlShared.CommPort_e)
            m_intModemPort = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property

    Dim m_datLastSyncDate As Date
    ''' <summary>
    ''' LastSyncDate, LastSyncTime, LastAlarmSyncDate and LastAlarmSyncTime are plain storage. They
    ''' are not pushed to the task manager and do not mark the system Modified.
    ''' </summary>
    Public Property LastSyncDate() As Date
        Get
            Return m_datLastSyncDate
        End Get
        Set(ByVal value As Date)
            m_datLastSyncDate = value
        End Set
    End Property

    'IMMSSystem piece of this property is necessary in case there are different users
    'who wish to use the system and their connectionstring is the issue.
    Dim m_datLastSyncTime As Date
    Public Property LastSyncTime() As Date
        Get
            Return m_datLastSyncTime
        End Get
        Set(ByVal value As Date)
            m_datLastSyncTime = value
        End Set
    End Property

    Dim m_datLastAlarmSyncDate As Date
    Public Property LastAlarmSyncDate() As Date
        Get
            Return m_datLastAlarmSyncDate
        End Get
        Set(ByVal value As Date)
            m_datLastAlarmSyncDate = value
        End Set
    End Property

    Dim m_datLastAlarmSyncTime As Date
    Public Property LastAlarmSyncTime() As Date
        Get
            Return m_datLastAlarmSyncTime
        End Get
        Set(ByVal value As Date)
            m_datLastAlarmSyncTime = value
        End Set
    End Property

    Dim m_datAlarmSyncStartTime As Date
    ''' <summary>
    ''' The property is typed String while the field is a Date. Each set converts the text to a
    ''' Date, so an unparsable string throws InvalidCastException before any task is updated. Each
    ''' get formats the Date back as text.
    ''' </summary>
    Public Property AlarmSyncStartTime() As String
        Get
            Return m_datAlarmSyncStartTime
        End Get
        Set(ByVal value As String)
            m_datAlarmSyncStartTime = value
            ' Every AlarmSyncTask in the task list receives the new StartTime, not just the first
            ' one. The tasks get the string exactly as passed in.
            If ComMGR IsNot Nothing AndAlso ComMGR.TaskMGR IsNot Nothing Then
                For Each s As GenericCommManager.SystemTask In ComMGR.TaskMGR.SystemTasks
                    If TypeOf s Is GenericCommManager.AlarmSyncTask Then
                        CType(s, GenericCommManager.AlarmSyncTask).StartTime = value
                    End If
                Next
            End If
        End Set
    End Property

    Dim m_datSyncStartTime As Date
    ''' <summary>
    ''' Converts between String and Date the same way as AlarmSyncStartTime, and forwards the start
    ''' time to every AutoSyncTask.
    ''' </summary>
    Public Property SyncStartTime() As String
        Get
            Return m_datSyncStartTime
        End Get
        Set(ByVal value As String)
            m_datSyncStartTime = value
            If ComMGR IsNot Nothing AndAlso ComMGR.TaskMGR IsNot Nothing Then
                For Each tsk As GenericCommManager.SystemTask In ComMGR.TaskMGR.SystemTasks
                    If TypeOf tsk Is GenericCommManager.AutoSyncTask Then
                        CType(tsk, GenericCommManager.AutoSyncTask).StartTime = value
                    End If
                Next
            End If
        End Set
    End Property

    Dim m_eAlarmSyncInterval As GenericCommManager.mdlDeclarations.AlarmSyncInterval_e
    Public Property AlarmSyncInterval() As GenericCommManager.mdlDeclarations.AlarmSyncInterval_e
        Get
            Return m_eAlarmSyncInterval
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.AlarmSyncInterval_e)
            m_eAlarmSyncInterval = value
            ' When no manager or task manager is assigned, only the field changes. The tasks
            ' receive nothing until this setter runs again after ComMGR is set.
            If ComMGR IsNot Nothing AndAlso ComMGR.TaskMGR IsNot Nothing Then
                For Each tsk As GenericCommManager.SystemTask In ComMGR.TaskMGR.SystemTasks
                    If TypeOf tsk Is GenericCommManager.AlarmSyncTask Then
                        CType(tsk, GenericCommManager.AlarmSyncTask).IntervalValue = value
                        ' Daily maps to a Daily interval type, UseAutoSync leaves the type as it is,
                        ' and every other interval uses the type value given in the Case Else.
                        ' IntervalValue is written first in every case.
                        If value <> GenericCommManager.mdlDeclarations.AlarmSyncInterval_e.UseAutoSync Then
                            Select Case value
                                Case GenericCommManager.mdlDeclarations.AlarmSyncInterval_e.Daily
                                    CType(tsk, GenericCommManager.AlarmSyncTask).IntervalType = GenericCommManager.IntervalType.Daily
                                Case Else
                                    CType(tsk, GenericCommManager.AlarmSyncTask).IntervalType = CType(1, GenericCommManager.IntervalType)
                            End Select
                        Else
                            ' For UseAutoSync, the task's IntervalType is set to None.
                            CType(tsk, GenericCommManager.AlarmSyncTask).IntervalType = GenericCommManager.IntervalType.None
                        End If
                    End If
                Next
            End If
        End Set
    End Property

    Dim m_eSyncInterval As GenericCommManager.mdlDeclarations.SyncInterval_e
    Public Property SyncInterval() As GenericCommManager.mdlDeclarations.SyncInterval_e
        Get
            Return m_eSyncInterval
        End Get
        Set(ByVal value As GenericCommManager.mdlDeclarations.SyncInterval_e)
            m_eSyncInterval = value
            ' The setter updates only AutoSyncTask entries; alarm sync tasks are left to
            ' AlarmSyncInterval.
            If ComMGR IsNot Nothing AndAlso ComMGR.TaskMGR IsNot Nothing Then
                For Each tsk As GenericCommManager.SystemTask In ComMGR.TaskMGR.SystemTasks
                    If TypeOf tsk Is GenericCommManager.AutoSyncTask Then
                        CType(tsk, GenericCommManager.AutoSyncTask).IntervalValue = value
                        ' For None, only IntervalValue is updated; the task's IntervalType keeps
                        ' whatever it held before. Daily maps to Daily and every other value to
                        ' Hourly.
                        If value <> GenericCommManager.mdlDeclarations.SyncInterval_e.None Then
                            Select Case value
                                Case GenericCommManager.mdlDeclarations.SyncInterval_e.Daily
                                    CType(tsk, GenericCommManager.AutoSyncTask).IntervalType = GenericCommManager.IntervalType.Daily
                                Case Else
                                    CType(tsk, GenericCommManager.AutoSyncTask).IntervalType = GenericCommManager.IntervalType.Hourly
                            End Select
                        End If

                    End If
                Next
            End If
        End Set
    End Property

    Dim m_strSpecialistName As String
    ''' <summary>
    ''' The Specialist contact fields, WaterCost and WaterCostUnitSize all follow the same pattern:
    ''' store the value, then mark the system Modified unless a load is running. None of them is
    ''' validated.
    ''' </summary>
    Public Property SpecialistName() As String
        Get
            Return m_strSpecialistName
        End Get
        Set(ByVal value As String)
            m_strSpecialistName = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property
    Dim m_strSpecialistAccount As String
    Public Property SpecialistAccount() As String
        Get
            Return m_strSpecialistAccount
        End Get
        Set(ByVal value As String)
            m_strSpecialistAccount = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property
    Dim m_strSpecialistAddress As String
    Public Property SpecialistAddress() As String
        Get
            Return m_strSpecialistAddress
        End Get
        Set(ByVal value As String)
            m_strSpecialistAddress = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property
    Dim m_strSpecialistPhone As String
    Public Property SpecialistPhone() As String
        Get
            Return m_strSpecialistPhone
        End Get
        Set(ByVal value As String)
            m_strSpecialistPhone = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property

    Dim m_sngWaterCost As Single
    Public Property WaterCost() As Single
        Get
            Return m_sngWaterCost
        End Get
        Set(ByVal value As Single)
            m_sngWaterCost = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property

    Dim m_colDeletedSystemNonWaterWindows As New NonWaterWindows
    ''' <summary>
    ''' Kept apart from NonWaterWindows so that the save can write deletions. SaveToSQL and
    ''' SaveToOleDb write it only when it has items, and nothing in this class empties it after a
    ''' save.
    ''' </summary>
    Public Property DeletedSystemNonWaterWindows() As NonWaterWindows
        Get
            Return m_colDeletedSystemNonWaterWindows
        End Get
        Set(ByVal value As NonWaterWindows)
            m_colDeletedSystemNonWaterWindows = value
        End Set
    End Property

    Dim m_colNonWaterWindows As New NonWaterWindows
    ''' <summary>
    ''' RefreshFromDB clears this collection before reloading. The save methods write it only when
    ''' it is not empty.
    ''' </summary>
    Public Property NonWaterWindows() As NonWaterWindows
        Get
            Return m_colNonWaterWindows
        End Get
        Set(ByVal value As NonWaterWindows)
            m_colNonWaterWindows = value
        End Set
    End Property

    Dim m_intWaterCostUnitSize As Integer
    Public Property WaterCostUnitSize() As Integer
        Get
            Return m_intWaterCostUnitSize
        End Get
        Set(ByVal value As Integer)
            m_intWaterCostUnitSize = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property

    Dim m_strSpecialistFax As String
    Public Property SpecialistFax() As String
        Get
            Return m_strSpecialistFax
        End Get
        Set(ByVal value As String)
            m_strSpecialistFax = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property

    Dim m_strSpecialistEMail As String
    Public Property SpecialistEMail() As String
        Get
            Return m_strSpecialistEMail
        End Get
        Set(ByVal value As String)
            m_strSpecialistEMail = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property

    ''' <summary>
    ''' Returns the system name, or Nothing while SystemName has not been set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_strSystemName
    End Function

#Region " ILinkableClientObject Implementation - Note System Obj does not directly Implement ILinkableClientObject "

    ''' <summary>
    ''' Returns the same name as ToString and GetSystemName.
    ''' </summary>
    Public ReadOnly Property DisplayText() As String Implements IIMMSCommander.DisplayText
        Get
            Return m_strSystemName
        End Get
    End Property

    Public ReadOnly Property IMMSType() As ControllerEmulation.SharedLib.IMMSCommandType_e Implements IIMMSCommander.IMMSType
        Get
            Return IMMSEnums.IMMSCommandType_e.System_e
        End Get
    End Property

    Dim m_sysID As Integer
    ''' <summary>
    ''' DeviceID returns this value. Setting it does not mark the system Modified.
    ''' </summary>
    Public Property SystemID() As Integer
        Get
            Return m_sysID
        End Get
        Set(ByVal value As Integer)
            m_sysID = value
        End Set
    End Property
    Dim m_strSystemName As String
    ''' <summary>
    ''' ToString, DisplayText and GetSystemName all read this value. Changing it outside a load
    ''' marks the system Modified.
    ''' </summary>
    Public Property SystemName() As String
        Get
            Return m_strSystemName
        End Get
        Set(ByVal value As String)
            m_strSystemName = value
            If SharedLib.LoadStatusManager.IsLoading = False Then DataStatus = SharedLib.DataStatus_e.Modified
        End Set
    End Property
    Dim m_colDeletedSystemSites As New Sites
    ''' <summary>
    ''' SaveToSQL and SaveToOleDb write this collection only when it has items. RefreshFromDB does
    ''' not clear it.
    ''' </summary>
    Public Property DeletedSystemSites() As Sites
        Get
            Return m_colDeletedSystemSites
        End Get
        Set(ByVal value As Sites)
            m_colDeletedSystemSites = value
        End Set
    End Property
    Dim m_colSystemSites As New Sites
    ''' <summary>
    ''' Nearly every lookup in this class iterates this collection. If it is replaced with Nothing,
    ''' those lookups fail into their Catch blocks and return their defaults.
    ''' </summary>
    Public Property SystemSites() As Sites
        Get
            Return m_colSystemSites
        End Get
        Set(ByVal value As Sites)
            m_colSystemSites = value
        End Set
    End Property
    ''' <summary>
    ''' An ETSourceID of 0 marks a controller without an ET source. Placeholder controllers are
    ''' included, because the controller type is not checked. The method returns Nothing after a
    ''' reported exception.
    ''' </summary>
    Public Function GetAllNonETControllers() As System.Collections.ObjectModel.Collection(Of ControllerBase)
        Try
            Dim colNonETControllers As ObjectModel.Collection(Of ControllerBase) = New ObjectModel.Collection(Of ControllerBase)

            For Each s As SiteBase In SystemSites
                For Each ctlr As ControllerBase In s.SiteControllers
                    If ctlr.ETSourceID = 0 Then
                        colNonETControllers.Add(ctlr)
                    End If
                Next
            Next
            Return colNonETControllers
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            Call uEx.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Performs the same search as GetControllerByID and returns the match as an IETController. A
    ''' controller that cannot be converted to IETController throws, the exception is reported, and
    ''' the method returns Nothing.
    ''' </summary>
    Public Function GetETSource(ByVal iSourceID As Integer) As IETController Implements ControllerEmulation.IETSystem.GetETSource
        Try
            For Each s As SiteBase In Me.SystemSites
                For Each ctrlr As ControllerBase In CType(s, SiteBase).SiteControllers
                    If ctrlr.ControllerID = iSourceID Then Return ctrlr
                Next
            Next
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' A dependent is a controller whose ETSourceID is positive, differs from its own ControllerID,
    ''' and equals ctlrID. Example: controllers 5 (source 5), 7 (source 5) and 9 (source 0).
    ''' GetAllETDependents(5) returns only 7, because controller 5 is its own source.
    ''' </summary>
    Public Function GetAllETDependents(ByVal ctlrID As Integer) As System.Collections.ObjectModel.Collection(Of IETController) Implements IETSystem.GetAllETDependents
        Try
            Dim colETExcludedControllers As ObjectModel.Collection(Of IETController) = New ObjectModel.Collection(Of IETController)
            For Each s As SiteBase In SystemSites
                For Each ctlr As ControllerBase In s.SiteControllers
                    ' Because ETSourceID must be greater than 0, passing 0 or a negative ID always
                    ' yields an empty collection.
                    If ctlr.ETSourceID > 0 AndAlso ctlr.ETSourceID <> ctlr.ControllerID AndAlso ctlr.ETSourceID = ctlrID Then
                        colETExcludedControllers.Add(ctlr)
                    End If
                Next
            Next
            Return colETExcludedControllers
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function

    'It is assumed that with no ID param, we want all ET dependents associated with the system
    Public Function GetAllETDependents() As System.Collections.ObjectModel.Collection(Of IETController) Implements IETSystem.GetAllETDependents

        ' get a list of controllers that are dependents -- remember that a source only has itself
        'as a source. 

        Try
            ' Uses the same rule without the ID filter, so it returns every controller that takes
            ' ET from another controller. With the example above, that is only controller 7.
            Dim colETExcludedControllers As ObjectModel.Collection(Of IETController) = New ObjectModel.Collection(Of IETController)
            For Each s As SiteBase In SystemSites
                For Each ctlr As ControllerBase In s.SiteControllers
                    If ctlr.ETSourceID > 0 AndAlso ctlr.ETSourceID <> ctlr.ControllerID Then
                        colETExcludedControllers.Add(ctlr)
                    End If
                Next
            Next
            Return colETExcludedControllers
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try

    End Function
    ''' <summary>
    ''' A source is a controller whose ETSourceID equals its own ControllerID. With the example
    ''' above, that is controller 5. A controller whose ControllerID and ETSourceID are both 0 also
    ''' passes this equality.
    ''' </summary>
    Public Function GetAllETSources() As System.Collections.ObjectModel.Collection(Of IETController) Implements ControllerEmulation.IETSystem.GetAllETSources
        Try
            Dim colETSources As ObjectModel.Collection(Of IETController) = New ObjectModel.Collection(Of IETController)
            For Each s As SiteBase In SystemSites
                For Each ctlr As ControllerBase In s.SiteControllers
                    If ctlr.ETSourceID = ctlr.ControllerID Then
                        colETSources.Add(ctlr)
                    End If
                Next
            Next
            Return colETSources
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Any positive ETSourceID qualifies, so sources and dependents are returned together. With the
    ''' example above, that is 5 and 7 but not 9.
    ''' </summary>
    Public Function GetAllETControllers() As System.Collections.ObjectModel.Collection(Of IETController) Implements ControllerEmulation.IETSystem.GetAllETControllers
        Try
            Dim colETControllers As ObjectModel.Collection(Of IETController) = New ObjectModel.Collection(Of IETController)
            For Each s As SiteBase In SystemSites
                For Each ctlr As ControllerBase In s.SiteControllers
                    If ctlr.ETSourceID > 0 Then
                        colETControllers.Add(ctlr)
                    End If
                Next
            Next
            Return colETControllers
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function
    Dim m_eACCRuntimeResolution As IMMSEnums.ACCRuntimeResolution_e
    ''' <summary>
    ''' Plain storage. Unlike the port and unit settings, changing it does not mark the system
    ''' Modified.
    ''' </summary>
    Public Property ACCRuntimeResolution() As IMMSEnums.ACCRuntimeResolution_e
        Get
            Return m_eACCRuntimeResolution
        End Get
        Set(ByVal value As IMMSEnums.ACCRuntimeResolution_e)
            m_eACCRuntimeResolution = value
        End Set
    End Property
#End Region

#Region "ISystem Implementation"
    ''' <summary>
    ''' Returns SystemID, so the system's device ID changes whenever SystemID is reassigned.
    ''' </summary>
    Public ReadOnly Property DeviceID() As Integer Implements GenericCommManager.mdlDeclarations.ISystemDevice.DeviceID
        Get
            Return SystemID
        End Get
    End Property

    ''' <summary>
    ''' A fixed value. The system itself is not one of the typed devices the communication manager
    ''' addresses.
    ''' </summary>
    Public ReadOnly Property DeviceType() As GenericCommManager.mdlDeclarations.DeviceType_e Implements GenericCommManager.mdlDeclarations.ISystemDevice.DeviceType
        Get
            Return GenericCommManager.mdlDeclarations.DeviceType_e.UNDEFINED
        End Get
    End Property
#End Region

#Region " IVerify Implementation "

    ''' <summary>
    ''' Only the entity type string is copied, into EntityName; entityID is not stored on the
    ''' violation. This class never creates m_objViolations, so Violations must be assigned first.
    ''' Otherwise Add throws NullReferenceException, and because there is no Try here it reaches the
    ''' caller.
    ''' </summary>
    Public Function AddViolation(ByVal EntityType As String, ByVal entityID As Long, ByVal ViolationLevel As ViolationLevel_e, ByVal ViolationType As ViolationType_e, ByVal ViolationStart As Date, ByVal ViolationEnd As Date) As Object Implements IVerify.AddViolation
        Dim v As VerificationViolation = New VerificationViolation
        v.EntityName = EntityType
        v.ViolationLevel = ViolationLevel
        v.ViolationStart = ViolationStart
        v.ViolationEnd = ViolationEnd
        v.ViolationType = ViolationType
        m_objViolations.Add(v)
        Return v
    End Function

    ''' <summary>
    ''' Calls the shared ACCController.ResetSyncFlags for each ACCController inside ACC sites.
    ''' Non-ACC controllers in those sites and all conventional sites are skipped.
    ''' </summary>
    Public Sub ResetSyncFlags()
        Try
            For Each s As SiteBase In SystemSites
                If TypeOf s Is SiteACC Then
                    For Each c As ControllerBase In s.SiteControllers
                        If TypeOf c Is ACCController Then ACCController.ResetSyncFlags(c)
                    Next
                End If
            Next
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing. With no Violations collection assigned, Clear throws to the caller.
    ''' </summary>
    Public Function ClearViolationData() As Object Implements IVerify.ClearViolationData
        m_objViolations.Clear()
    End Function

    Dim m_objViolations As VerificationViolations
    Public Property Violations() As VerificationViolations Implements IVerify.Violations
        Get
            Return m_objViolations
        End Get
        Set(ByVal Value As VerificationViolations)
            m_objViolations = Value
        End Set
    End Property

#End Region 'implemented from Interface

    'We just want to modify the database from a global prog_Exit_click
    Public Event ForcedDisconnect(ByVal sender As Object)
    ''' <summary>
    ''' Resets DownloadSucceeded on every controller. That flag gates
    ''' ComMGR_CreateHistoricalIrrigationEvents, so after a reset a controller is skipped there
    ''' until something sets the flag again. Any exception is swallowed, leaving the later
    ''' controllers unchanged.
    ''' </summary>
    Private Sub ComMGR_ClearDownloadSuccessFlags(ByVal sender As Object) Handles _comMGR.ClearDownloadSuccessFlags
        Try
            For Each s As SiteBase In Me.SystemSites
                For Each c As ControllerBase In CType(s, SiteBase).SiteControllers
                    c.DownloadSucceeded = False
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Relays the start of communication with this system as the sender. Handler failures are
    ''' swallowed.
    ''' </summary>
    Private Sub ComMGR_CommStarting(ByVal sender As Object) Handles _comMGR.CommStarting
        Try
            RaiseEvent CommStarting(Me)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ComMGR_CommStatusChange(ByVal sender As Object, ByVal blnActive As Boolean) Handles _comMGR.CommStatusChange
        Try
            ' The flag is set before the event is raised, so a handler that reads IsCommunicating
            ' sees the new state.
            If blnActive = True Then
                m_blnIsCommunicating = True
            Else
                m_blnIsCommunicating = False
            End If
            RaiseEvent CommStatusChange(Me, blnActive)
        Catch ex As Exception
            Dim uex As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uex.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the global load state, the same value the setters check before marking the system
    ''' Modified.
    ''' </summary>
    Public ReadOnly Property IsLoading() As Boolean
        Get
            Return SharedLib.LoadStatusManager.IsLoading
        End Get
    End Property
    Dim m_blnIsLoaded As Boolean
    ''' <summary>
    ''' Nothing in this class sets IsLoaded; ReactToDBOpen leaves it as it was.
    ''' </summary>
    Public Property IsLoaded() As Boolean
        Get
            Return m_blnIsLoaded
        End Get
        Set(ByVal value As Boolean)
            m_blnIsLoaded = value
        End Set
    End Property
    Dim m_blnIsSaving As Boolean
    ''' <summary>
    ''' WriteToDB does not set or clear this flag; callers maintain it.
    ''' </summary>
    Public Property IsSaving() As Boolean
        Get
            Return m_blnIsSaving
        End Get
        Set(ByVal value As Boolean)
            m_blnIsSaving = value
        End Set
    End Property
    Dim m_blnIsCommunicating As Boolean
    ''' <summary>
    ''' Set by ComMGR_CommStatusChange and cleared by ComMGR_CommFinished. There is no setter, so
    ''' only those handlers change it.
    ''' </summary>
    Public ReadOnly Property IsCommunicating() As Boolean
        Get
            Return m_blnIsCommunicating
        End Get
    End Property
    ''' <summary>
    ''' Only relays the report. LastCommReport is not updated and nothing is written to the
    ''' database.
    ''' </summary>
    Private Sub ComMGR_PostLastCommReport(ByVal sender As Object, ByVal comRPT As GenericCommManager.mdlDeclarations.CommTransmissionReport) Handles _comMGR.PostLastCommReport
        Try
            RaiseEvent PostLastCommReport(Me, comRPT)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clears IsCommunicating before relaying, so handlers already see communication as finished.
    ''' The manager's sender is passed on instead of this system.
    ''' </summary>
    Private Sub ComMGR_CommFinished(ByVal sender As Object) Handles _comMGR.CommFinished
        Try
            m_blnIsCommunicating = False
            RaiseEvent CommFinished(sender)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub


    'work around until refactored
    Dim m_eDataStatus As SharedLib.DataStatus_e
    ''' <summary>
    ''' The setter accepts only Modified, New_Data, None, ReadFromDB and the status whose numeric
    ''' value is 7. Any other value is ignored without an error, and the previous status remains.
    ''' </summary>
    Public Property DataStatus() As SharedLib.DataStatus_e Implements SharedLib.IDataObject.DataStatus
        Get
            Return m_eDataStatus
        End Get
        Set(ByVal value As SharedLib.DataStatus_e)
            Select Case value
                Case SharedLib.DataStatus_e.Modified, SharedLib.DataStatus_e.New_Data, SharedLib.DataStatus_e.None, SharedLib.DataStatus_e.ReadFromDB, CType(7, SharedLib.DataStatus_e)
                    m_eDataStatus = value
                Case Else
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Returns the same unit as WaterFlowUnit, read from the field directly.
    ''' </summary>
    Public Function GetFlowUnits() As ControllerEmulation.FlowUnit_e Implements GenericCommManager.mdlDeclarations.ISystemDevice.GetFlowUnits
        Return m_eWaterFlowUnit
    End Function

    ''' <summary>
    ''' Relays a print request unchanged, keeping the manager's sender. Handler failures are
    ''' swallowed.
    ''' </summary>
    Private Sub ComMGR_PostReportForPrinting(ByVal sender As Object, ByVal dataObj As Object, ByVal colMaps As ControllerEmulation.ColInfoCollection) Handles _comMGR.PostReportForPrinting
        Try
            RaiseEvent PrintReport(sender, dataObj, colMaps)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs the emulator in CreateHistoricalEvents mode for each controller that has a real type, a
    ''' successful download and comm enabled, inside a site with comm enabled. It then saves today's
    ''' events once if any controller ran. dtDate is not used, and the emulator receives Now() as
    ''' both times. Example: two comm-enabled sites with three controllers, one of them with
    ''' DownloadSucceeded False, give two emulator runs and one save.
    ''' </summary>
    Private Sub ComMGR_CreateHistoricalIrrigationEvents(ByVal sender As Object, ByVal dtDate As Date) Handles _comMGR.CreateHistoricalIrrigationEvents
        Dim ctlSaveToDB As Boolean
        Try
            For Each s As SiteBase In SystemSites
                ' A site with comm disabled is skipped as a whole, whatever its controllers' own
                ' flags say.
                If s.CommEnabled = False Then Continue For
                For Each ct As ControllerBase In s.SiteControllers
                    If ct.ControllerType <> IMMSEnums.ControllerType_e.No_Controller AndAlso ct.DownloadSucceeded AndAlso ct.CommEnabled Then
                        ' The Try covers both loops and the save. An exception in one controller's
                        ' emulation therefore ends the whole pass, and SaveTodaysEvents does not
                        ' run for the controllers that had already been emulated.
                        ct.Emulator.RunEmulator(Nothing, ControllerEmulation.EmulationOptions_e.CreateHistoricalEvents, Now(), Now())
                        ctlSaveToDB = True
                    End If
                Next
            Next
            If ctlSaveToDB = True Then SaveTodaysEvents()
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Boolean from SaveContTodaysEvents is discarded. Only an exception is reported.
    ''' </summary>
    Private Sub SaveTodaysEvents()
        Try
            If IMMSSQL2005DBAccess.SaveContTodaysEvents(Me) Then
            End If
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            Call uEx.HandleException(ex, True)
        End Try
    End Sub


#Region " IIMMSCommander Implementation "

    ''' <summary>
    ''' Empties sites, notes, non-water windows and plants, then lets GetSystem refill this object
    ''' from conn. If GetSystem fails, the object stays emptied. Deleted sites, deleted windows and
    ''' maps are not cleared here. The result is never set, so the function returns False.
    ''' </summary>
    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB
        Try
            Me.SystemSites.Clear()
            Me.NotesList.Clear()
            Me.NonWaterWindows.Clear()
            Me.PlantsObj.Clear()
            IMMSSQLDBAccess.IMMSSQL2005DBAccess.GetSystem(conn, Me)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function
    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB
    End Function
#End Region
    ''' <summary>
    ''' Writes each map according to its DataStatus: New_Data is added, Deleted is removed and
    ''' Modified is updated. Any other status is skipped. The result is never set, so the function
    ''' returns False even after every write succeeds.
    ''' </summary>
    Public Function SaveMaps(ByVal conn As SqlConnection) As Boolean
        Try
            For Each m As SMMapReference In Me.Maps
                Select Case m.DataStatus
                    Case SharedLib.DataStatus_e.New_Data
                        IMMSSQL2005DBAccess.AddMap(conn, m)
                    Case SharedLib.DataStatus_e.Deleted
                        IMMSSQL2005DBAccess.DeleteMap(conn, m)
                    Case SharedLib.DataStatus_e.Modified
                        IMMSSQL2005DBAccess.ModifyMap(conn, m)
                End Select
            Next
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function

    Private Function SaveToSQL(ByVal sqlConn As SqlConnection) As Boolean
        Try
            If Me.DataStatus <> ControllerEmulation.SharedLib.DataStatus_e.ReadFromDB Then
                ' ClearPool marks every pooled connection for this connection string to be
                ' discarded. The open sqlConn stays usable, and it is dropped rather than pooled
                ' when it is closed.
                SqlConnection.ClearPool(sqlConn)
            End If
            ' The write order is system row, plants, maps, non-water windows, deleted non-water
            ' windows, notes, sites, deleted sites. The status returns to ReadFromDB only when
            ' every step completes; any exception leaves the status unchanged and the method
            ' returns False. ModifySystem catches its own errors, so its False (the system row
            ' not written, e.g. the server not reached) returns False here too.
            If Not IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifySystem(Me) Then Return False
            ' Plants are written only when the collection exists and is not empty.
            If PlantsObj IsNot Nothing Then
                If m_objPlants.Count > 0 Then
                    m_objPlants.WriteToDB(sqlConn)
                End If
            End If

            For Each m As SMMapReference In Me.Maps
                Select Case m.DataStatus
                    Case SharedLib.DataStatus_e.New_Data
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddMap(sqlConn, m)
                    Case SharedLib.DataStatus_e.Deleted
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteMap(sqlConn, m)
                    Case SharedLib.DataStatus_e.Modified
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyMap(sqlConn, m)
                End Select
            Next

            If NonWaterWindows.Count > 0 Then Call NonWaterWindows.WriteToDB(sqlConn)
            If DeletedSystemNonWaterWindows.Count > 0 Then Call DeletedSystemNonWaterWindows.WriteToDB(sqlConn)
            ' NotesList is written even when it is empty, unlike the other collections in this
            ' sequence.
            Call NotesList.WriteToDB(sqlConn)
            If Me.SystemSites.Count > 0 Then SystemSites.WriteToDB(sqlConn)
            If Me.DeletedSystemSites.Count > 0 Then Call DeletedSystemSites.WriteToDB(sqlConn)
            ' ReadFromDB is one of the values the DataStatus setter accepts, so this reset always
            ' takes effect.
            Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.ReadFromDB
            Return True
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same order as SaveToSQL on an OLE DB connection, with two differences: there is
    ''' no ClearPool, and ModifySystem's result is ignored. The plants, maps, windows, notes and
    ''' sites are therefore written even when the system row was not.
    ''' </summary>
    Private Function SaveToOleDb(ByVal oleConn As OleDbConnection) As Boolean
        Try
            IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifySystem(Me)
            If PlantsObj IsNot Nothing Then
                If m_objPlants.Count > 0 Then
                    m_objPlants.WriteToDB(oleConn)
                End If
            End If

            For Each m As SMMapReference In Me.Maps
                Select Case m.DataStatus
                    Case SharedLib.DataStatus_e.New_Data
                        Call IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddMap(oleConn, m)
                    Case SharedLib.DataStatus_e.Deleted
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteMap(oleConn, m)
                    Case SharedLib.DataStatus_e.Modified
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyMap(oleConn, m)
                End Select
            Next

            If NonWaterWindows.Count > 0 Then Call NonWaterWindows.WriteToDB(oleConn)
            If DeletedSystemNonWaterWindows.Count > 0 Then Call DeletedSystemNonWaterWindows.WriteToDB(oleConn)
            Call NotesList.WriteToDB(oleConn)
            If Me.SystemSites.Count > 0 Then SystemSites.WriteToDB(oleConn)
            If Me.DeletedSystemSites.Count > 0 Then Call DeletedSystemSites.WriteToDB(oleConn)
            Me.DataStatus = SharedLib.DataStatus_e.ReadFromDB
            Return True
        Catch ex As Exception

            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            Call uEx.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Conn only chooses the provider: a SqlConnection selects the SQL path and anything else
    ''' selects OLE DB. The passed object is never opened or written. Each path opens a new
    ''' connection from CurrentConnectionString and hands it to SaveToSQL or SaveToOleDb.
    ''' </summary>
    Public Function WriteToDB( _
    ByRef Conn As System.Data.IDbConnection) _
    As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Dim blnSaved As Boolean
        Try
            ' A Nothing connection returns False before any GUI status event is raised.
            If Conn Is Nothing Then Return False

            RaiseEvent PostGUIStatus(Me, GenericCommManager.mdlDeclarations.GuiStatus.Communicating)
            If TypeOf Conn Is SqlConnection Then
                Using sqlconn As New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                    Try
                        Try
                            ' A failed Open is reported but not rethrown, so SaveToSQL still runs
                            ' on the closed connection. Its own Catch then reports the failure,
                            ' and the method returns False.
                            sqlconn.Open()
                        Catch ex As Exception
                            Dim uEx3 As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
                            Call uEx3.HandleException(ex, True)
                        End Try
                        blnSaved = SaveToSQL(sqlconn)
                    Catch ex As Exception
                        Dim uEx2 As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
                        Call uEx2.HandleException(ex, True)
                    End Try
                    sqlconn.Close()
                End Using

            Else
                Using oleconn As New OleDb.OleDbConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                    Try
                        Try
                            ' Behaves like the SQL branch: an Open failure is reported, and
                            ' SaveToOleDb runs anyway.
                            oleconn.Open()
                        Catch ex As Exception
                            Dim uEx3 As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
                            Call uEx3.HandleException(ex, True)
                        End Try
                        blnSaved = SaveToOleDb(oleconn)
                    Catch ex As Exception
                        Dim uEx2 As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
                        Call uEx2.HandleException(ex, True)
                    End Try
                    oleconn.Close()
                End Using

            End If
            ' DBSaved and the Normal status are raised even when the save failed. For example, if
            ' ModifySystem returns False, blnSaved is False but DBSaved still fires, so callers
            ' must check the returned Boolean.
            RaiseEvent DBSaved(Me)
            RaiseEvent PostGUIStatus(Me, GenericCommManager.mdlDeclarations.GuiStatus.Normal)
            Return blnSaved
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            Call uEx.HandleException(ex, True)
        End Try
    End Function
#Region " Fenlazo SystemBin Shared System Interface Implementation "
    Dim m_objGraphicObject As ControllerEmulation.BrivanixGraphicObject
    ''' <summary>
    ''' GetPosition reads the graphic through this field. The setter stores the value without any
    ''' check.
    ''' </summary>
    Public Property GraphicObject() As ControllerEmulation.EmuRectangleGraphic Implements ControllerEmulation.IETSystem.GraphicObject
        Get
            Return m_objGraphicObject
        End Get
        Set(ByVal value As ControllerEmulation.EmuRectangleGraphic)
            m_objGraphicObject = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the attached graphic's position, or a PointF at (0, 0) when no graphic is attached.
    ''' </summary>
    Public Function GetPosition() As System.Drawing.PointF Implements ControllerEmulation.IETSystem.GetPosition
        If m_objGraphicObject IsNot Nothing Then Return m_objGraphicObject.GetPosition()
        Return New System.Drawing.PointF
    End Function

    Dim m_sngVer_SimFlow As Single
    ''' <summary>
    ''' The Ver_ properties are plain storage for the IVerify checks. Setting them does not mark the
    ''' system Modified and does not raise any event.
    ''' </summary>
    Public Property Ver_SimFlow() As Single Implements IVerify.Ver_SimFlow
        Get
            Return m_sngVer_SimFlow
        End Get
        Set(ByVal value As Single)
            m_sngVer_SimFlow = value
        End Set
    End Property

    Dim m_blnVer_Exclude As Boolean
    Public Property Ver_Exclude() As Boolean Implements IVerify.Ver_Exclude
        Get
            Return m_blnVer_Exclude
        End Get
        Set(ByVal value As Boolean)
            m_blnVer_Exclude = value
        End Set
    End Property

    Dim m_datVer_FlowViolationStart As DateTime
    Public Property Ver_FlowViolationStart() As Date Implements IVerify.Ver_FlowViolationStart
        Get
            Return m_datVer_FlowViolationStart
        End Get
        Set(ByVal value As Date)
            m_datVer_FlowViolationStart = value
        End Set
    End Property
    Dim m_blnVer_FlowViolation As Boolean
    Public Property Ver_FlowViolation() As Boolean Implements IVerify.Ver_FlowViolation
        Get
            Return m_blnVer_FlowViolation
        End Get
        Set(ByVal value As Boolean)
            m_blnVer_FlowViolation = value
        End Set
    End Property

    Dim m_datVer_FlowViolationEnd As DateTime
    Public Property Ver_FlowViolationEnd() As Date Implements IVerify.Ver_FlowViolationEnd
        Get
            Return m_datVer_FlowViolationEnd
        End Get
        Set(ByVal value As Date)
            m_datVer_FlowViolationEnd = value
        End Set
    End Property

    ''' <summary>
    ''' A unit other than GPM, LPM or CubicMeters leaves the factor at 1, so MaxWaterFlow is
    ''' returned unchanged.
    ''' </summary>
    Public ReadOnly Property Ver_WaterFlow() As Single Implements IVerify.Ver_WaterFlow
        Get
            Try
                Dim MultiplyBy As Double = 1
                ' MaxWaterFlow is scaled by the factor for the current WaterFlowUnit. For
                ' example, 100 with LPM returns 26.42, 100 with CubicMeters returns 440.29, and
                ' GPM returns 100 unchanged.
                Select Case WaterFlowUnit
                    Case ControllerEmulation.FlowUnit_e.GPM
                        'Nothing to do.
                    Case ControllerEmulation.FlowUnit_e.LPM
                        MultiplyBy = 0.2642007926023778
                    Case ControllerEmulation.FlowUnit_e.CubicMeters
                        MultiplyBy = 4.40286753930247
                End Select
                ' The Integer MaxWaterFlow times the Double factor gives a Double, which is
                ' narrowed to Single on return.
                Return MaxWaterFlow() * MultiplyBy
            Catch ex As Exception
            End Try
        End Get
    End Property
    Dim m_intMaxWaterFlow As Integer
    ''' <summary>
    ''' The raw flow value that Ver_WaterFlow scales. It is plain storage and does not mark the
    ''' system Modified.
    ''' </summary>
    Public Property MaxWaterFlow() As Integer
        Get
            Return m_intMaxWaterFlow
        End Get
        Set(ByVal value As Integer)
            m_intMaxWaterFlow = value
        End Set
    End Property

    Dim m_blnVer_WindowViolation As Boolean
    Public Property Ver_WindowViolation() As Boolean Implements IVerify.Ver_WindowViolation
        Get
            Return m_blnVer_WindowViolation
        End Get
        Set(ByVal value As Boolean)
            m_blnVer_WindowViolation = value
        End Set
    End Property

    Dim m_datVer_WindowViolationEnd As DateTime
    Public Property Ver_WindowViolationEnd() As Date Implements IVerify.Ver_WindowViolationEnd
        Get
            Return m_datVer_WindowViolationEnd
        End Get
        Set(ByVal value As Date)
            m_datVer_WindowViolationEnd = value
        End Set
    End Property

    Dim m_datVer_WindowViolationStart As Date
    Public Property Ver_WindowViolationStart() As Date Implements IVerify.Ver_WindowViolationStart
        Get
            Return m_datVer_WindowViolationStart
        End Get
        Set(ByVal value As Date)
            m_datVer_WindowViolationStart = value
        End Set
    End Property

    Dim m_blnVer_IsRunning As Boolean
    Public Property Ver_IsRunning() As Boolean Implements IVerify.Ver_IsRunning
        Get
            Return m_blnVer_IsRunning
        End Get
        Set(ByVal value As Boolean)
            m_blnVer_IsRunning = value
        End Set
    End Property
#End Region

#Region "Events:"


    ''' <summary>
    ''' This SqlConnection exists only so that WriteToDB takes the SQL path. WriteToDB opens its own
    ''' connection, so this one is only disposed. WriteToDB also raises Communicating and Normal
    ''' itself, so listeners see that pair twice, nested. WriteToDB's result is ignored.
    ''' </summary>
    Private Sub ComMGR_PerformSilentSaveAndBackup(ByVal sender As Object) Handles _comMGR.PerformSilentSaveAndBackup
        Dim conn As SqlClient.SqlConnection
        Try
            RaiseEvent PostGUIStatus(Me, GenericCommManager.mdlDeclarations.GuiStatus.Communicating)
            conn = New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
            Using conn
                If Me.WriteToDB(conn) Then
                End If
            End Using
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        Finally
            RaiseEvent PostGUIStatus(Me, GenericCommManager.mdlDeclarations.GuiStatus.Normal)
        End Try
    End Sub

    ''' <summary>
    ''' Each site is added as an IETSite. If a site cannot be converted, the empty Catch returns
    ''' Nothing instead of a partial list.
    ''' </summary>
    Public Function GetSites() As System.Collections.ObjectModel.Collection(Of ControllerEmulation.IETSite) Implements ControllerEmulation.IETSystem.GetSites
        Try
            Dim colSites As System.Collections.ObjectModel.Collection(Of ControllerEmulation.IETSite) = New System.Collections.ObjectModel.Collection(Of ControllerEmulation.IETSite)
            For Each s As SiteBase In Me.SystemSites
                colSites.Add(s)
            Next
            Return colSites
        Catch ex As Exception

        End Try
    End Function

    Private Sub ComMGR_PostDetailedProgressInfo(ByVal sender As Object, ByVal info As String) Handles _comMGR.PostDetailedProgressInfo
    End Sub

    ''' <summary>
    ''' The loop body returns on its first iteration, so this only tests whether a comm-enabled ACC
    ''' site has any controller entry at all, placeholders included. It returns False when none
    ''' does.
    ''' </summary>
    Public Function HasACCControllers() As Boolean Implements ControllerEmulation.IETSystem.HasACCControllers
        Try
            For Each obj As SiteBase In SystemSites
                If obj.CommEnabled = True AndAlso TypeOf obj Is SiteACC Then
                    For Each o As ControllerBase In obj.SiteControllers
                        Return True
                    Next
                End If
            Next
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Applies the same test to comm-enabled conventional sites. It returns False when none has a
    ''' controller entry, and also after a swallowed exception.
    ''' </summary>
    Public Function HasSiCiControllers() As Boolean Implements ControllerEmulation.IETSystem.HasSiCiControllers
        Try
            For Each obj As SiteBase In SystemSites
                If obj.CommEnabled = True AndAlso TypeOf obj Is SiteConventional Then
                    For Each o As ControllerBase In obj.SiteControllers
                        Return True
                    Next
                End If
            Next
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The queue holds at most one command added here: a CommAction is enqueued only while the
    ''' queue is empty, and a second command arriving while one waits is dropped silently. Nothing
    ''' and non-CommAction objects are ignored. With no queue assigned, reading SyncRoot throws and
    ''' the Catch drops the command.
    ''' </summary>
    Public Sub AddCmdToQueue(ByVal cmd As Object) Implements ControllerEmulation.IETSystem.AddCmdToQueue
        Try
            If cmd IsNot Nothing AndAlso TypeOf cmd Is GenericCommManager.mdlDeclarations.CommAction Then
                ' Locking the queue's ICollection.SyncRoot, which HasQueuedCommand and
                ' RemoveCmdFromQueue also lock, makes the count check and the enqueue one atomic
                ' step with respect to them.
                SyncLock CType(m_colQueuedCommands, ICollection).SyncRoot
                    If m_colQueuedCommands.Count = 0 Then m_colQueuedCommands.Enqueue(cmd)
                End SyncLock
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the queue is unassigned, because the NullReferenceException falls into
    ''' the empty Catch.
    ''' </summary>
    Public Function HasQueuedCommand() As Boolean
        Try
            SyncLock CType(m_colQueuedCommands, ICollection).SyncRoot
                Return m_colQueuedCommands.Count > 0
            End SyncLock
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' This class never creates the queue. A queue must be assigned through QueuedCommands before
    ''' the queue methods can do anything.
    ''' </summary>
    Private m_colQueuedCommands As Queue(Of GenericCommManager.mdlDeclarations.CommAction)
    Public Property QueuedCommands() As Queue(Of GenericCommManager.mdlDeclarations.CommAction)
        Get
            Return m_colQueuedCommands
        End Get
        Set(ByVal Value As Queue(Of GenericCommManager.mdlDeclarations.CommAction))
            m_colQueuedCommands = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the dequeued CommAction. It returns Nothing when the queue is empty or unassigned.
    ''' </summary>
    Public Function RemoveCmdFromQueue() As Object Implements ControllerEmulation.IETSystem.RemoveCmdFromQueue
        Try
            SyncLock CType(m_colQueuedCommands, ICollection).SyncRoot
                If m_colQueuedCommands.Count > 0 Then
                    Return m_colQueuedCommands.Dequeue()
                End If
            End SyncLock
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' When a command is waiting, it is removed and discarded, and a full system sync is started
    ''' instead; the command itself is not passed to DoSystemSync. The check and the removal take
    ''' the lock separately. If the queue empties in between, RemoveCmdFromQueue returns Nothing and
    ''' the sync still starts.
    ''' </summary>
    Private Sub ComMGR_CommWorkerFinished(ByVal sender As Object) Handles _comMGR.CommWorkerFinished
        Try
            If HasQueuedCommand() Then
                RemoveCmdFromQueue()
                ComMGR.DoSystemSync()
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "IFenlazoCentralDatabase Interface Implementation:"
    ''' <summary>
    ''' Always reports the IMMS central type. PopulateMGRPAndProgramsMenu selects its branches from
    ''' this value.
    ''' </summary>
    Public ReadOnly Property CentralType() As Fenlazo.Surveyor.SurveyorGraphics.Tools.eFenlazoCentralTypes Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase.CentralType
        Get
            Return eFenlazoCentralTypes.IMMS
        End Get
    End Property

    ''' <summary>
    ''' Clears the graphic object references held by every site, every controller and each
    ''' controller's stations, walking the same collections the map library receives. A failed cast
    ''' stops the walk, and the remaining objects keep their references.
    ''' </summary>
    Public Sub ClearClientObjectRefs() Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase.ClearClientObjectRefs
        Try
            'clear gcl collection
            Dim colls As System.Collections.ArrayList
            colls = GetLocationGroupsColl()
            For Each obj As ILinkableLocationGroupObject In colls
                CType(obj, ILinkableClientObject).GraphicObjectRefs.Clear()
            Next
            colls = GetControllersColl()
            For Each cbobj As ILinkableControllerObject In colls
                CType(cbobj, ILinkableClientObject).GraphicObjectRefs.Clear()
                Dim colStations As System.Collections.ArrayList = cbobj.GetStationsColl()
                Dim stbobj As ILinkableIMMSStationObject
                For Each stbobj In colStations
                    CType(stbobj, ILinkableClientObject).GraphicObjectRefs.Clear()
                Next
            Next
        Catch ex As Exception
            Dim uex As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uex.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the first four characters of strKey and converts the rest with Val. For example, four
    ''' prefix characters followed by 12 give 12. A non-numeric remainder gives 0 and so matches a
    ''' controller with ID 0. A key shorter than four characters makes Right throw; the exception is
    ''' reported and the method returns Nothing.
    ''' </summary>
    Public Function GetControllerByKey(ByVal strKey As String, ByVal siteKey As String) As ILinkableControllerObject _
    Implements IFenlazoCentralDatabase.GetControllerByKey
        Try
            Dim strID As String = Right(strKey, Len(strKey) - 4)
            ' An empty siteKey searches every site. Otherwise only the site whose key matches is
            ' searched, so the same controller ID in another site is not returned.
            If Len(siteKey) = 0 Then
                For Each s As SiteBase In SystemSites
                    For Each c As ControllerBase In s.SiteControllers
                        If c.ControllerID = Val(strID) Then Return c
                    Next
                Next
            Else
                For Each s As SiteBase In SystemSites
                    ' A site key is LocationGroupKey concatenated with SiteID.
                    ' GetLocationGroupByKey and GetControllersBySite compare against the same
                    ' format.
                    If siteKey = CentralObjectKeys.LocationGroupKey & s.SiteID Then
                        For Each c As ControllerBase In s.SiteControllers
                            If c.ControllerID = Val(strID) Then Return c
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Includes every controller entry, placeholders included, in site order. The single-argument
    ''' BuildMapMenu searches this list by key. The method returns Nothing after a reported
    ''' exception.
    ''' </summary>
    Public Function GetControllersColl() As System.Collections.ArrayList Implements IFenlazoCentralDatabase.GetControllersColl
        Try
            Dim coll As System.Collections.ArrayList = New System.Collections.ArrayList()
            For Each s As SiteBase In SystemSites
                For Each c As ControllerBase In s.SiteControllers
                    coll.Add(c)
                Next
            Next
            Return coll
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Function
    Public Function GetCurrentCatalogName() As String Implements IFenlazoCentralDatabase.GetCurrentCatalogName
        'the only way this code should execute is if we can't figure out who the active database is
        Return GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase
    End Function

    ''' <summary>
    ''' These collection members return a new, empty ArrayList on every call, so each caller gets
    ''' its own empty list.
    ''' </summary>
    Public Function GetDRUsColl() As System.Collections.ArrayList Implements IFenlazoCentralDatabase.GetDRUsColl
        Return New System.Collections.ArrayList
    End Function

    Public Function GetHeadsDataColl() As System.Collections.ArrayList Implements IFenlazoCentralDatabase.GetHeadsDataColl
        Return New System.Collections.ArrayList
    End Function

    ''' <summary>
    ''' Returns the first site whose key matches, or Nothing when none does. There is no Try, so an
    ''' exception reaches the caller.
    ''' </summary>
    Public Function GetLocationGroupByKey(ByVal strKey As String) As ILinkableLocationGroupObject Implements IFenlazoCentralDatabase.GetLocationGroupByKey
        For Each s As SiteBase In SystemSites
            If strKey = CentralObjectKeys.LocationGroupKey & s.SiteID Then Return s
        Next
    End Function
    ''' <summary>
    ''' Returns the sites in their collection order. ClearClientObjectRefs walks this list.
    ''' </summary>
    Public Function GetLocationGroupsColl() As System.Collections.ArrayList Implements IFenlazoCentralDatabase.GetLocationGroupsColl
        Dim coll As System.Collections.ArrayList = New System.Collections.ArrayList()
        For Each s As SiteBase In SystemSites
            coll.Add(s)
        Next
        Return coll
    End Function
    Public Function GetManagementGroupsColl() As System.Collections.ArrayList Implements IFenlazoCentralDatabase.GetManagementGroupsColl
        Return New System.Collections.ArrayList
    End Function

    Public Function GetPipesColl() As System.Collections.ArrayList Implements IFenlazoCentralDatabase.GetPipesColl
        Return New System.Collections.ArrayList
    End Function

    Public Function GetSubGroupByKey(ByVal strKey As String) As ILinkableSubGroupObject Implements IFenlazoCentralDatabase.GetSubGroupByKey
        Return New System.Collections.ArrayList
    End Function

    Public Function GetSubGroupsColl() As System.Collections.ArrayList Implements IFenlazoCentralDatabase.GetSubGroupsColl
        Return New ArrayList
    End Function

    ''' <summary>
    ''' Returns SystemName, the same value ToString and DisplayText use.
    ''' </summary>
    Public Function GetSystemName() As String Implements IFenlazoCentralDatabase.GetSystemName
        Return SystemName
    End Function

    ''' <summary>
    ''' A fixed count, matching HasActiveSystemProgram, which always reports True.
    ''' </summary>
    Public Function GetSystemProgramCount() As Integer Implements IFenlazoCentralDatabase.GetSystemProgramCount
        Return 1
    End Function

    Public Function GetSystemProgramType() As eSystemProgramType Implements IFenlazoCentralDatabase.GetSystemProgramType
        Return eSystemProgramType.STATION_PROGRAMS
    End Function

    Public Function GetWaterSourcesColl() As System.Collections.ArrayList Implements IFenlazoCentralDatabase.GetWaterSourcesColl
        Return New ArrayList
    End Function

    Public Function HasActiveSystemProgram() As Boolean Implements IFenlazoCentralDatabase.HasActiveSystemProgram
        Return True

    End Function

    ''' <summary>
    ''' Returns True as soon as any site has a controller entry, placeholders included. It returns
    ''' False when none does.
    ''' </summary>
    Public Function HasControllers() As Boolean Implements IFenlazoCentralDatabase.HasControllers
        For Each s As SiteBase In SystemSites
            If s.SiteControllers.Count > 0 Then Return True
        Next
    End Function
    ''' <summary>
    ''' Returns True when at least one site exists and False otherwise.
    ''' </summary>
    Public Function HasLocationGroups() As Boolean Implements IFenlazoCentralDatabase.HasLocationGroups
        If SystemSites.Count > 0 Then Return True
    End Function

    Public Function HasSubGroups() As Boolean Implements IFenlazoCentralDatabase.HasSubGroups
        Return False
    End Function

    Public Sub SetBitMapPath(ByVal strPath As String) Implements IFenlazoCentralDatabase.SetBitMapPath
    End Sub

    ''' <summary>
    ''' Only stores the path. DatabasePath does not mark the system Modified.
    ''' </summary>
    Public Sub SetDatabasePath(ByVal strPath As String) Implements IFenlazoCentralDatabase.SetDatabasePath
        Try
            Me.DatabasePath = strPath

        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

    Public Sub HandleMenusForIMMS( _
        ByVal colLinkedPGMs As System.Collections.Hashtable, _
        ByRef pgmsByMGRP As System.Collections.Hashtable, _
        ByRef iLinker As ILinkerUtility, _
        ByRef mnuItemProgramsIn As System.Windows.Forms.MenuItem) _
        Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase.HandleMenusForIMMS

        Dim m_objSystem As IMMSSystem = Me
        Dim v01ctlr As Fenlazo.Surveyor.SurveyorGraphics.LinkManager.SMControlZoneAccess = CType(iLinker, Fenlazo.Surveyor.SurveyorGraphics.LinkManager.SMControlZoneAccess)

    End Sub

    ''' <summary>
    ''' Returns without touching the menu when iLinker is Nothing. The program tables are local and
    ''' start empty.
    ''' </summary>
    Public Sub PopulateMGRPAndProgramsMenu(ByVal ctlr As ILinkableControllerObject, ByRef mnuItemProgramsIn As System.Windows.Forms.MenuItem, ByRef iLinker As ILinkerUtility) Implements IFenlazoCentralDatabase.PopulateMGRPAndProgramsMenu

        Dim colLinkedPGMs As New System.Collections.Hashtable
        Dim pgmsByMGRP As New System.Collections.Hashtable
        Dim iDB As IFenlazoCentralDatabase = Me
        Dim smCtlr As Fenlazo.Surveyor.SurveyorGraphics.LinkManager.SMControlZoneAccess = iLinker

#Region "Parameter Analysis"
        If smCtlr Is Nothing Then
            '// not called from SMControlzone, don't construct menu 
            Return
        End If
        If mnuItemProgramsIn IsNot Nothing AndAlso ctlr IsNot Nothing Then
            Select Case Me.CentralType
                Case eFenlazoCentralTypes.FENLAZO
                    ' do nothing
                Case eFenlazoCentralTypes.IMMS

                Case eFenlazoCentralTypes.LEXIS
                Case eFenlazoCentralTypes.MANIX
            End Select
        End If
#End Region
        Dim colPrograms As New System.Collections.Hashtable




        '11-14-2005  Early access mods

        If pgmsByMGRP.Count > 0 Then
            Select Case Me.CentralType

                Case eFenlazoCentralTypes.FENLAZO
                Case eFenlazoCentralTypes.IMMS
                Case eFenlazoCentralTypes.LEXIS
                Case eFenlazoCentralTypes.MANIX
            End Select

        End If

        '// don't add separator to menu if no managment groups
        If colLinkedPGMs.Count > 0 Then
            Select Case Me.CentralType
                Case eFenlazoCentralTypes.IMMS
                    Dim mnuItem As New System.Windows.Forms.MenuItem
                    mnuItem.Text = "-"
                    mnuItemProgramsIn.MenuItems.Add(mnuItem)
            End Select
        End If

        '// add all non MGRP programs to Programs menu
        If colLinkedPGMs.Count > 0 Then
            Select Case Me.CentralType
                Case eFenlazoCentralTypes.IMMS
                    For Each obj As ProgramBase In colLinkedPGMs.Values
                        Try 'try writing the name in the program menu
                            Dim newMnuItem As SMExtendedMenuItem = New SMExtendedMenuItem(obj.FullName, AddressOf smCtlr.ControllerFCP_Click)

                            newMnuItem.Tag = obj
                            mnuItemProgramsIn.MenuItems.Add(newMnuItem)
                        Catch ex As Exception
                            Throw ex
                        End Try
                    Next
                Case eFenlazoCentralTypes.FENLAZO
                    '// do not add separator (handled above with pgm by MGRP)
                Case eFenlazoCentralTypes.LEXIS
                Case eFenlazoCentralTypes.MANIX
                    Dim mnuItem As New System.Windows.Forms.MenuItem
                    mnuItem.Text = "-"
                    mnuItemProgramsIn.MenuItems.Add(mnuItem)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' IMMS Specific, although some parts of this could become useful by other flavors
    ''' </summary>
    ''' <param name="iLinker"></param>
    ''' <param name="clientObj"></param>
    ''' <remarks></remarks>
    Private Sub BuildMapMenu(ByRef iLinker As ILinkerUtility, ByVal clientObj As ILinkableClientObject)
        Dim m_objSystem As IMMSSystem
        Dim smii As System.Windows.Forms.MenuItem
        Try
            m_objSystem = Me
            ' A Nothing client object returns before the menu is cleared, so the old menu stays.
            If clientObj Is Nothing Then Return
            Dim v01ctlr As Fenlazo.Surveyor.SurveyorGraphics.LinkManager.SMControlZoneAccess = iLinker
            If TypeOf clientObj Is ILinkableControllerObject Then
                'IMMS
                v01ctlr.Menu.MenuItems.Clear()

                Dim ctrlr As ControllerBase = clientObj
                ' m_ctlr and m_CurrentControllerKey are left set after the menu is built here. The
                ' single-argument overload clears them after its loop.
                v01ctlr.m_ctlr = DirectCast(clientObj, ControllerBase)
                v01ctlr.m_CurrentControllerKey = ctrlr.Key
                'Add caption
                smii = New SMExtendedMenuItem(I18n.GetString("FORM_CONTROL_43") & " (" & CType(ctrlr, ControllerBase).ControllerAddress.ToString & ")", _
                AddressOf v01ctlr.Controllers_Click)
                CType(smii, SMExtendedMenuItem).Tag = ctrlr
                v01ctlr.Menu.MenuItems.Add(smii)
                smii = New SMExtendedMenuItem(I18n.GetString("CTLA_NAME_1226") & " " & CType(ctrlr, ControllerBase).ControllerName, _
                    AddressOf v01ctlr.Controllers_Click)
                CType(smii, SMExtendedMenuItem).Tag = ctrlr
                v01ctlr.Menu.MenuItems.Add(smii)

                '-------------------
                smii = New System.Windows.Forms.MenuItem("-")
                v01ctlr.Menu.MenuItems.Add(smii)
                '-------------------
                If TypeOf ctrlr Is ACCController Then 'the next three apply to ACC only
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SETGLOB_392"), AddressOf v01ctlr.SetControllerGlobals_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                    smii = New SMExtendedMenuItem(I18n.GetString("CTLC_COMMCHE_1286"), AddressOf v01ctlr.CommCheck_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                    smii = New SMExtendedMenuItem(I18n.GetString("CTLA_RETRIEV_1212"), AddressOf v01ctlr.ControllerFlowTotals_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                Else
                    smii = New SMExtendedMenuItem(I18n.GetString("GUIS_SETCONT_2124"), AddressOf v01ctlr.SetDateTime_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                End If
                smii = New System.Windows.Forms.MenuItem("-")
                v01ctlr.Menu.MenuItems.Add(smii)
                smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SETSEAS_400"), AddressOf v01ctlr.ContSeasonAdjust_Click)
                CType(smii, SMExtendedMenuItem).Tag = ctrlr
                v01ctlr.Menu.MenuItems.Add(smii)

                smii = New System.Windows.Forms.MenuItem("-")
                v01ctlr.Menu.MenuItems.Add(smii)


                'Group these together on the pageUp/PageDown Group
                If TypeOf ctrlr Is ACCController Then
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CONTROL_426"), AddressOf v01ctlr.SetOffDays_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CANCELC_427"), AddressOf v01ctlr.CancelOffDays_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                Else
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CONTROL_394"), AddressOf v01ctlr.SetControllerOnOff_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CONTROL_395"), AddressOf v01ctlr.CancelOffDays_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                End If
                smii = New System.Windows.Forms.MenuItem("-")
                v01ctlr.Menu.MenuItems.Add(smii)
                '-----------------------------
                smii = New SMExtendedMenuItem(I18n.GetString("MDLD_RUNPROG_398"), AddressOf v01ctlr.RunProgram_Click)
                CType(smii, SMExtendedMenuItem).Tag = ctrlr
                v01ctlr.Menu.MenuItems.Add(smii)
                smii = New SMExtendedMenuItem(I18n.GetString("MDLD_RUNSTAT_399"), AddressOf v01ctlr.ManualStart_Click)
                CType(smii, SMExtendedMenuItem).Tag = ctrlr
                v01ctlr.Menu.MenuItems.Add(smii)

                '-------------------
                smii = New System.Windows.Forms.MenuItem("-")
                v01ctlr.Menu.MenuItems.Add(smii)
                '-------------------
                If TypeOf ctrlr Is ACCController Then 'the next two apply to ACC only
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_PAUSEIR_410"), AddressOf v01ctlr.PauseIrrigation_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CANCELP_411"), AddressOf v01ctlr.CancelPauseIrrigation_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr
                    v01ctlr.Menu.MenuItems.Add(smii)
                End If
                smii = New SMExtendedMenuItem(I18n.GetString("MDLD_STOPIRR_401"), AddressOf v01ctlr.StopIrrigation_Click)
                CType(smii, SMExtendedMenuItem).Tag = ctrlr
                v01ctlr.Menu.MenuItems.Add(smii)

                '-------------------
                If ctrlr.ETSource IsNot Nothing Then
                    smii = New System.Windows.Forms.MenuItem("-")
                    v01ctlr.Menu.MenuItems.Add(smii)
                    '-------------------
                    smii = New SMExtendedMenuItem(I18n.GetString("CTLE_GETETRA_1406"), AddressOf v01ctlr.GetControllerETRain_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr.ETSource
                    v01ctlr.Menu.MenuItems.Add(smii)
                    smii = New SMExtendedMenuItem(I18n.GetString("CTLE_ETREPOR_1402"), AddressOf v01ctlr.ShowETReports_Click)
                    CType(smii, SMExtendedMenuItem).Tag = ctrlr.ETSource
                    v01ctlr.Menu.MenuItems.Add(smii)
                End If
                '-------------------
                smii = New System.Windows.Forms.MenuItem("-")
                v01ctlr.Menu.MenuItems.Add(smii)
                '-------------------
                'synchronize ctlr
                smii = New SMExtendedMenuItem(I18n.GetString("FRMC_SYNCHRO_320"), AddressOf v01ctlr.ControllerSynch_Click)
                CType(smii, SMExtendedMenuItem).Tag = ctrlr
                v01ctlr.Menu.MenuItems.Add(smii)

                'the link object is a location group
            ElseIf TypeOf clientObj Is ILinkableLocationGroupObject Then

                'clear menu
                v01ctlr.Menu.MenuItems.Clear()


                'the current location group
                Dim oSite As SiteBase = CType(clientObj, ILinkableLocationGroupObject)

                ' The controller key is cleared for a site menu, while m_ctlr keeps whatever an
                ' earlier controller menu left in it.
                v01ctlr.m_CurrentLocationGroupKey = oSite.Key
                v01ctlr.m_CurrentControllerKey = ""

                'get the menu done like the navigator menu
                If TypeOf oSite Is SiteACC Then
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITECOM_431") & " (" & CType(oSite, SiteBase).GetName & ")", AddressOf v01ctlr.LGCommCheck_click)
                    CType(smii, SMExtendedMenuItem).Tag = oSite
                    v01ctlr.Menu.MenuItems.Add(smii)

                Else 'no comm check on non-acc's 
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITEDAT_435") & " (" & CType(oSite, SiteBase).GetName & ")", AddressOf v01ctlr.LGSetDateTime_Click)
                    CType(smii, SMExtendedMenuItem).Tag = oSite
                    v01ctlr.Menu.MenuItems.Add(smii)
                End If
                smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITESEA_439"), AddressOf v01ctlr.LGSeasonAdjust_Click)
                CType(smii, SMExtendedMenuItem).Tag = oSite
                v01ctlr.Menu.MenuItems.Add(smii)

                smii = New System.Windows.Forms.MenuItem("-")
                v01ctlr.Menu.MenuItems.Add(smii)

                '-------------------

                If TypeOf oSite Is SiteACC Then
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITEPRO_433"), AddressOf v01ctlr.LGSetSiteOffDays_Click)
                    CType(smii, SMExtendedMenuItem).Tag = oSite
                    v01ctlr.Menu.MenuItems.Add(smii)
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CANCELS_434"), AddressOf v01ctlr.LGCancelSiteOffDays_Click)
                    CType(smii, SMExtendedMenuItem).Tag = oSite
                    v01ctlr.Menu.MenuItems.Add(smii)
                Else 'conventional only commands
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITEONO_437"), AddressOf v01ctlr.LGSetSiteOnOff_Click)
                    CType(smii, SMExtendedMenuItem).Tag = oSite
                    v01ctlr.Menu.MenuItems.Add(smii)
                    '--
                    smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITERAI_436"), AddressOf v01ctlr.LGSetSiteRainOff_Click)
                    CType(smii, SMExtendedMenuItem).Tag = oSite
                    v01ctlr.Menu.MenuItems.Add(smii)
                End If

                '---------------
                smii = New System.Windows.Forms.MenuItem("-")
                v01ctlr.Menu.MenuItems.Add(smii)
                '------------
                ' turn off all irrigation for site value 
                smii = New SMExtendedMenuItem(I18n.GetString("MDLD_STOPIRR_401"), AddressOf v01ctlr.LGStopIrrigation_Click)
                CType(smii, SMExtendedMenuItem).Tag = oSite
                v01ctlr.Menu.MenuItems.Add(smii)

                '---------------
                'synchronize site
                smii = New SMExtendedMenuItem(I18n.GetString("GUIS_SYNCHRO_2111"), AddressOf v01ctlr.LocationGroupSynch_Click)
                CType(smii, SMExtendedMenuItem).Tag = oSite
                v01ctlr.Menu.MenuItems.Add(smii)

                ' '--------------------- 4-4-06
                smii = New System.Windows.Forms.MenuItem("-")
                v01ctlr.Menu.MenuItems.Add(smii)
            Else
                ' Any other kind of client object returns here, and the current menu stays as it
                ' is.
                Return
            End If
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            Call uEx.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the menu from the linker's LinkObjectType and the client key of its current graphic
    ''' object, instead of from a passed object. Each branch clears the menu before adding items to
    ''' it.
    ''' </summary>
    Private Sub BuildMapMenu(ByRef iLinker As ILinkerUtility)
        Dim m_objSystem As IMMSSystem
        Dim lnkObjTyp As eGraphicsLinkObjectType
        Dim smii As System.Windows.Forms.MenuItem
        Dim smsm As System.Windows.Forms.MenuItem
        Dim ctlst As String

        Try

            m_objSystem = Me                'this pointer
            If iLinker Is Nothing Then Return
            Dim v01ctlr As Fenlazo.Surveyor.SurveyorGraphics.LinkManager.SMControlZoneAccess = CType(iLinker, Fenlazo.Surveyor.SurveyorGraphics.LinkManager.SMControlZoneAccess)
            lnkObjTyp = v01ctlr.LinkObjectType

            ' the children of these object types have already been culled
            Select Case v01ctlr.LinkObjectType
                Case eGraphicsLinkObjectType.KEY_CONTROLLER
                    'add controllers

                    Call v01ctlr.Menu.MenuItems.Clear()
                    If m_objSystem IsNot Nothing AndAlso v01ctlr.CurrentGraphicObject IsNot Nothing Then
                        ctlst = v01ctlr.CurrentGraphicObject.ClientKey
                        If Len(ctlst) > 0 Then ' position.   10/24/07
                            Try

                                For Each ctlr1 As ControllerBase In m_objSystem.GetControllersColl
                                    ' Only a controller that has a flow meter gets this menu. The
                                    ' loop has no Exit For, so several controllers sharing the key
                                    ' would each append their own items.
                                    If ctlr1.Key = ctlst AndAlso ctlr1.FlowMeter IsNot Nothing Then
                                        'Add caption
                                        v01ctlr.m_ctlr = ctlr1
                                        v01ctlr.m_CurrentControllerKey = ctlr1.Key
                                        smii = New SMExtendedMenuItem(I18n.GetString("FORM_CONTROL_43") & " (" & CType(ctlr1, ControllerBase).ControllerAddress.ToString & ")", _
                                      AddressOf v01ctlr.Controllers_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)
                                        smii = New SMExtendedMenuItem(I18n.GetString("CTLA_NAME_1226") & " " & CType(ctlr1, ControllerBase).FullName, _
                                            AddressOf v01ctlr.Controllers_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        'separator
                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        'menu flow totals

                                        Dim ControllergetFlowTotalskey As String
                                        ' Removes every colon from the localized label,
                                        ' case-insensitively. Start 1 with count -1 means all
                                        ' occurrences.
                                        ControllergetFlowTotalskey = Replace(I18n.GetString("CTLC_CURRENT_243"), ":", "", 1, -1, CompareMethod.Text)
                                        smii = New SMExtendedMenuItem(ControllergetFlowTotalskey, AddressOf v01ctlr.GetControllerFlowTotals_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)


                                    End If

                                Next
                                ' The selection is cleared once the menu is built, leaving each
                                ' item's Tag as the only link to its controller.
                                v01ctlr.m_CurrentControllerKey = ""
                                v01ctlr.m_ctlr = Nothing

                            Catch im As SMItemNotFoundException
                                Call Err.Clear()
                            End Try

                        End If
                    End If
                Case eGraphicsLinkObjectType.KEY_ETPOINT
                    ' *****ET Point menu
                    Call v01ctlr.Menu.MenuItems.Clear()
                    If m_objSystem IsNot Nothing AndAlso v01ctlr.CurrentGraphicObject IsNot Nothing Then
                        ctlst = v01ctlr.CurrentGraphicObject.ClientKey
                        If Len(ctlst) > 0 Then ' position.   10/24/07
                            Try

                                For Each ctlr1 As ControllerBase In m_objSystem.GetControllersColl
                                    ' Only a controller that has an ET source gets the ET menu.
                                    ' The ET items are tagged with that source.
                                    If ctlr1.Key = ctlst AndAlso ctlr1.ETSource IsNot Nothing Then
                                        'Add caption
                                        v01ctlr.m_ctlr = ctlr1
                                        v01ctlr.m_CurrentControllerKey = ctlr1.Key
                                        smii = New SMExtendedMenuItem(I18n.GetString("FORM_CONTROL_43") & " (" & CType(ctlr1, ControllerBase).ControllerAddress.ToString & ")", AddressOf v01ctlr.Controllers_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        smii = New SMExtendedMenuItem(I18n.GetString("CTLA_NAME_1226") & " " & CType(ctlr1, ControllerBase).ControllerName, AddressOf v01ctlr.Controllers_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        smii = New SMExtendedMenuItem(I18n.GetString("CTLE_GETETRA_1406"), AddressOf v01ctlr.GetControllerETRain_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1.ETSource
                                        v01ctlr.Menu.MenuItems.Add(smii)
                                        smii = New SMExtendedMenuItem(I18n.GetString("CTLE_ETREPOR_1402"), AddressOf v01ctlr.ShowETReports_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1.ETSource
                                        v01ctlr.Menu.MenuItems.Add(smii)


                                    End If
                                Next
                                v01ctlr.m_CurrentControllerKey = ""
                                v01ctlr.m_ctlr = Nothing
                            Catch im As SMItemNotFoundException
                                Call Err.Clear()
                            End Try

                        End If
                    End If
                Case eGraphicsLinkObjectType.KEY_SYSTEM_PROGRAM   '
                    'user has clicked on system program from the System program graphic 
                    ' the children of these object types have already been culled 
                    Call v01ctlr.Menu.MenuItems.Clear()
                    ' The title item shows the system name and carries no Tag.
                    Dim smiTitle As New System.Windows.Forms.MenuItem(m_objSystem.GetSystemName, AddressOf v01ctlr.SystemProgram_Click)
                    v01ctlr.Menu.MenuItems.Add(smiTitle)

                    smii = New System.Windows.Forms.MenuItem("-")
                    v01ctlr.Menu.MenuItems.Add(smii)

                Case eGraphicsLinkObjectType.KEY_TERMINALTBOXP1, eGraphicsLinkObjectType.KEY_HEADGRP
                    '// add all groups

                    Call v01ctlr.Menu.MenuItems.Clear()
                    If v01ctlr.CurrentGraphicObject IsNot Nothing Then
                        ctlst = v01ctlr.CurrentGraphicObject.ClientKey
                        If Len(ctlst) > 0 Then
                            Try

                                Dim oSite As ILinkableLocationGroupObject
                                ' Sites are looked up through the linker's ClientDB rather than
                                ' this object and are matched on their full key. Exit For stops at
                                ' the first match.
                                For Each oSite In v01ctlr.ClientDB.GetLocationGroupsColl
                                    If CType(oSite, ILinkableClientObject).Key = ctlst Then

                                        'Add caption
                                        v01ctlr.m_CurrentLocationGroupKey = CType(oSite, ILinkableClientObject).Key
                                        v01ctlr.m_CurrentControllerKey = ""
                                        'get the menu done like the navigator menu
                                        If TypeOf oSite Is SiteACC Then
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITECOM_431") & " (" & CType(oSite, ILinkableClientObject).GetName & ")", AddressOf v01ctlr.LGCommCheck_click)
                                            CType(smii, SMExtendedMenuItem).Tag = oSite
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                        Else 'no comm check on conv ctlrs
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITEDAT_435") & " (" & CType(oSite, ILinkableClientObject).GetName & ")", AddressOf v01ctlr.LGSetDateTime_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = oSite
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                        End If
                                        'add site 4-4-06

                                        smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITESEA_439"), AddressOf v01ctlr.LGSeasonAdjust_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = oSite
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        '-------------------

                                        If TypeOf oSite Is SiteACC Then
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITEPRO_433"), AddressOf v01ctlr.LGSetSiteOffDays_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = oSite
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CANCELS_434"), AddressOf v01ctlr.LGCancelSiteOffDays_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = oSite
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                        Else 'conventional only commands
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITEONO_437"), AddressOf v01ctlr.LGSetSiteOnOff_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = oSite
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                            '--
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SITERAI_436"), AddressOf v01ctlr.LGSetSiteRainOff_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = oSite
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                        End If

                                        '---------------
                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)
                                        '------------
                                        ' turn off all irrigation for site value 
                                        smii = New SMExtendedMenuItem(I18n.GetString("MDLD_STOPIRR_401"), AddressOf v01ctlr.LGStopIrrigation_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = oSite
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        smii = New SMExtendedMenuItem(I18n.GetString("GUIS_SYNCHRO_2111"), AddressOf v01ctlr.LocationGroupSynch_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = oSite
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        '--------------------- 4-4-06


                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)
                                        Exit For
                                    End If
                                Next
                                ' The site key is cleared after the menu is built, as with the
                                ' controller branches.
                                v01ctlr.m_CurrentLocationGroupKey = ""

                            Catch im As SMItemNotFoundException
                                Call Err.Clear()
                            End Try

                        End If
                    End If
                ' For this link type the menu is cleared and nothing is added to it.
                Case CType(11, eGraphicsLinkObjectType)
                    Call v01ctlr.Menu.MenuItems.Clear()
                    If m_objSystem IsNot Nothing AndAlso v01ctlr.CurrentGraphicObject IsNot Nothing Then
                        ctlst = v01ctlr.CurrentGraphicObject.ClientKey
                        If Len(ctlst) > 0 Then
                            Try
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                ' For these four link types, a station, or the station behind a head, gets a
                ' single manual-start item. If the object is neither, or the head has no station,
                ' the existing menu is kept uncleared.
                Case CType(0, eGraphicsLinkObjectType), CType(1, eGraphicsLinkObjectType), CType(2, eGraphicsLinkObjectType), CType(3, eGraphicsLinkObjectType)
                    'Get program number for selected head
                    If v01ctlr.CurrentGraphicObject IsNot Nothing AndAlso v01ctlr.CurrentGraphicObject.ClientObjectRef IsNot Nothing Then
                        Dim clientToGraphicObject As ILinkableClientObject = CType(v01ctlr.CurrentGraphicObject.ClientObjectRef, ILinkableClientObject)
                        If TypeOf clientToGraphicObject Is ILinkableStationObject Then
                            Dim lstnObjito As ILinkableStationObject = CType(clientToGraphicObject, ILinkableStationObject)
                            If lstnObjito IsNot Nothing Then
                                Call v01ctlr.Menu.MenuItems.Clear()
                                smsm = New SMExtendedMenuItem(I18n.GetString("MDLD_RUNSTAT_399") & " " & CType(lstnObjito, ILinkableClientObject).GetName, AddressOf v01ctlr.StartSelectedStations_Click) 'no localization req.
                                CType(smsm, SMExtendedMenuItem).Tag = lstnObjito
                                v01ctlr.Menu.MenuItems.Add(smsm)
                            End If
                        ElseIf TypeOf clientToGraphicObject Is ILinkableHeadObject Then
                            Dim lstnObjito As ILinkableStationObject = CType(clientToGraphicObject, ILinkableHeadObject).StationRef
                            If lstnObjito IsNot Nothing Then
                                Call v01ctlr.Menu.MenuItems.Clear()
                                smsm = New SMExtendedMenuItem(I18n.GetString("MDLD_RUNSTAT_399") & " " & CType(lstnObjito, ILinkableClientObject).GetName, AddressOf v01ctlr.StartSelectedStations_Click) 'no localization req.
                                CType(smsm, SMExtendedMenuItem).Tag = lstnObjito
                                v01ctlr.Menu.MenuItems.Add(smsm)
                            End If
                        End If
                    End If

                ' Builds the same full controller menu as the two-argument overload, found by key.
                ' The name caption here uses ControllerName, while the KEY_CONTROLLER branch uses
                ' FullName.
                Case eGraphicsLinkObjectType.KEY_HEADSDATA, eGraphicsLinkObjectType.KEY_DRU_INFOPOPUP
                    '// add current MGRP
                    v01ctlr.Menu.MenuItems.Clear()
                    If m_objSystem IsNot Nothing AndAlso v01ctlr.CurrentGraphicObject IsNot Nothing Then
                        ctlst = v01ctlr.CurrentGraphicObject.ClientKey
                        If Len(ctlst) > 0 Then
                            Try
                                For Each ctlr1 As ControllerBase In m_objSystem.GetControllersColl
                                    If ctlr1.Key = ctlst Then
                                        'Add caption
                                        v01ctlr.m_ctlr = ctlr1
                                        v01ctlr.m_CurrentControllerKey = ctlr1.Key
                                        smii = New SMExtendedMenuItem(I18n.GetString("FORM_CONTROL_43") & " (" & CType(ctlr1, ControllerBase).ControllerAddress.ToString & ")", AddressOf v01ctlr.Controllers_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)
                                        smii = New SMExtendedMenuItem(I18n.GetString("CTLA_NAME_1226") & " " & CType(ctlr1, ControllerBase).ControllerName, AddressOf v01ctlr.Controllers_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)
                                        'separator
                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)


                                        '-------------------

                                        If TypeOf ctlr1 Is ACCController Then 'the next three apply to ACC only
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SETGLOB_392"), AddressOf v01ctlr.SetControllerGlobals_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                            smii = New SMExtendedMenuItem(I18n.GetString("CTLC_COMMCHE_1286"), AddressOf v01ctlr.CommCheck_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                            smii = New SMExtendedMenuItem(I18n.GetString("CTLA_RETRIEV_1212"), AddressOf v01ctlr.ControllerFlowTotals_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                        Else
                                            smii = New SMExtendedMenuItem(I18n.GetString("GUIS_SETCONT_2124"), AddressOf v01ctlr.SetDateTime_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                        End If

                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        smii = New SMExtendedMenuItem(I18n.GetString("MDLD_SETSEAS_400"), AddressOf v01ctlr.ContSeasonAdjust_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)


                                        If TypeOf ctlr1 Is ACCController Then
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CONTROL_426"), AddressOf v01ctlr.SetOffDays_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CANCELC_427"), AddressOf v01ctlr.CancelOffDays_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                        Else

                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CONTROL_394"), AddressOf v01ctlr.SetControllerOnOff_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CONTROL_395"), AddressOf v01ctlr.CancelOffDays_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)

                                        End If

                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        smii = New SMExtendedMenuItem(I18n.GetString("MDLD_RUNPROG_398"), AddressOf v01ctlr.RunProgram_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)
                                        smii = New SMExtendedMenuItem(I18n.GetString("MDLD_RUNSTAT_399"), AddressOf v01ctlr.ManualStart_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        '-------------------
                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)
                                        '-------------------
                                        If TypeOf ctlr1 Is ACCController Then
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_PAUSEIR_410"), AddressOf v01ctlr.PauseIrrigation_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                            smii = New SMExtendedMenuItem(I18n.GetString("MDLD_CANCELP_411"), AddressOf v01ctlr.CancelPauseIrrigation_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                        End If
                                        smii = New SMExtendedMenuItem(I18n.GetString("MDLD_STOPIRR_401"), AddressOf v01ctlr.StopIrrigation_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        '-------------------
                                        If ctlr1.ETSource IsNot Nothing Then
                                            smii = New System.Windows.Forms.MenuItem("-")
                                            v01ctlr.Menu.MenuItems.Add(smii)

                                            '-------------------
                                            smii = New SMExtendedMenuItem(I18n.GetString("CTLE_GETETRA_1406"), AddressOf v01ctlr.GetControllerETRain_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1.ETSource
                                            v01ctlr.Menu.MenuItems.Add(smii)
                                            smii = New SMExtendedMenuItem(I18n.GetString("CTLE_ETREPOR_1402"), AddressOf v01ctlr.ShowETReports_Click)
                                            CType(smii, SMExtendedMenuItem).Tag = ctlr1.ETSource
                                            v01ctlr.Menu.MenuItems.Add(smii)

                                        End If
                                        '-------------------
                                        smii = New System.Windows.Forms.MenuItem("-")
                                        v01ctlr.Menu.MenuItems.Add(smii)
                                        '-------------------
                                        'synchronize ctlr
                                        smii = New SMExtendedMenuItem(I18n.GetString("FRMC_SYNCHRO_320"), AddressOf v01ctlr.ControllerSynch_Click)
                                        CType(smii, SMExtendedMenuItem).Tag = ctlr1
                                        v01ctlr.Menu.MenuItems.Add(smii)

                                        ' Stops at the first controller with the key, so only one
                                        ' controller's items are added.
                                        Exit For
                                    End If
                                Next
                                v01ctlr.m_CurrentControllerKey = ""
                                v01ctlr.m_ctlr = Nothing
                            Catch im As SMItemNotFoundException
                                Call Err.Clear()
                            End Try

                        End If


                    End If
            End Select
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

    'A public interface to build the map menu. One overload takes just the
    'iLinker object, the other also takes the specific clientObject
    'to build the menu from.
    Public Sub GenerateMapMenu(ByRef iLinker As Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkerUtility) Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase.GenerateMapMenu
        Try
            Call BuildMapMenu(iLinker)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            Call uEx.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only controllers and location groups pass through. A Nothing object, or any other kind,
    ''' leaves the menu unchanged.
    ''' </summary>
    Public Sub GenerateMapMenuOverride(ByRef iLinker As Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkerUtility, ByVal iLinkable As Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableClientObject) Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IFenlazoCentralDatabase.GenerateMapMenuOverride
        Try

            If iLinkable Is Nothing Then Exit Sub
            If TypeOf iLinkable Is Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableControllerObject = False Then
                If TypeOf iLinkable Is Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableLocationGroupObject = False Then Exit Sub
            End If

            Call BuildMapMenu(iLinker, iLinkable)

            'Since we have a new build menu for IMMS we can just call that no second method necessary.

        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            Call uEx.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Reads MapReference twice, scanning Maps each time. It returns an empty string when no map is
    ''' flagged root. A Nothing Maps collection throws to the caller.
    ''' </summary>
    Public Function GetMapURI() As String Implements IMapReference.GetMapURI
        If MapReference IsNot Nothing Then
            Return MapReference.MapURI
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns the root map reference, or Nothing when no map is flagged root.
    ''' </summary>
    Public Function GetMapRef() As SMMapReference Implements IMapReference.GetMapRef
        Dim _ref As SMMapReference = MapReference
        Return _ref
    End Function



    'Uses the communication manager language strings rather than those belonging to the generic surveyor
    Public Function TranslateMapItem(ByVal key As String) As String Implements IFenlazoCentralDatabase.TranslateMapItem
        ' On an exception the empty Catch leaves the function's result as Nothing.
        Try
            'Uses language string within COMMMANAGER rather than that within the generic surveyor
            TranslateMapItem = I18n.GetStringMap(key)
        Catch ex As Exception

        End Try
    End Function
    Public Function TranslateMapItemUsingMainBin(ByVal key As String) As String Implements IFenlazoCentralDatabase.TranslateMapItemUsingMainBin
        Try
            'Uses language string within COMMMANAGER rather than that within the generic surveyor
            Return I18n.GetStringMapUsingMainBin(key)
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when TreeviewSelection is unset, because the NullReferenceException falls
    ''' into the empty Catch.
    ''' </summary>
    Public Function GetSelectedLinkable() As Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableClientObject Implements IFenlazoCentralDatabase.GetSelectedLinkable
        Try
            'selected from map then would be copied to treeview selection AND selected in treeview then put here and treeview selection would be something else
            Return TreeviewSelection.IMMSItem
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the typed controllers of the site whose key matches, skipping No_Controller slots.
    ''' An unknown key gives an empty list, and an exception gives Nothing.
    ''' </summary>
    Public Function GetControllersBySite(ByVal siteKey As String) As ICollection Implements IFenlazoCentralDatabase.GetControllersBySite
        Try
            Dim ctlrList As System.Collections.Generic.List(Of Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableControllerObject) = New System.Collections.Generic.List(Of Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableControllerObject)

            For Each s As SiteBase In SystemSites
                If CentralObjectKeys.LocationGroupKey & s.SiteID = siteKey Then
                    For Each ct As ControllerBase In s.SiteControllers
                        If ct.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then
                            ctlrList.Add(ct)
                        End If
                    Next
                End If
            Next

            Return ctlrList
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Exposes the Alerts collection created with the instance. Assigning Nothing is accepted.
    ''' </summary>
    Public Property Alerts() As Alerts
        Get
            Return m_Alerts
        End Get
        Set(ByVal value As Alerts)
            m_Alerts = value
        End Set
    End Property

    'for now we return the IMMS map data folder
    Public Function GetMapFolderPath() As String
        ' On an exception the empty Catch makes this return Nothing rather than an empty string.
        Try
            Return GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.MapDataFolderPath
        Catch ex As Exception

        End Try
    End Function

#End Region




    ''' <summary>
    ''' Relays a forced disconnect with this system as the sender. Handler failures are reported,
    ''' not rethrown.
    ''' </summary>
    Private Sub ComMGR_ForcedDisconnect(ByVal sender As Object) Handles _comMGR.ForcedDisconnect
        Try
            RaiseEvent ForcedDisconnect(Me)
        Catch ex As Exception
            Dim uEx As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSSystem")
            uEx.HandleException(ex, True)
        End Try
    End Sub

#Region " IETSystem implementation "

    Public Sub ClearETSources()
        Try

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
End Namespace
