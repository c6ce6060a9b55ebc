' Builds a checkable tree of the system, its sites and their controllers, then emulates the
' checked controllers' programs over a chosen run of days and steps through that interval one
' minute at a time to find flow and non-water-window violations. A run goes from the Run button to
' BeginVerification, then determineVerificationLists (reset and select),
' AnalysisManager.InitAndRun, SimEventArrayFromAnalysisMGR (events),
' ProcedureToHandleRegularProgramEvents (starting statuses) and VerifyRegularProgramEvents (minute
' loop, closing pass, grid). State is shared through IVerify flags on each device object, which
' the event pass writes and the status pass reads, and through the form's violation list, which
' the grid shows. Init must run before any verification, since it creates the analysis manager and
' fills the tree.
#Region " ----- Imports List - "
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports L337Toolkit
Imports System.Windows.Forms
Imports IMSCore.CoreFramework
Imports ControllerEmulation
Imports IMSCore.IMMSEnums
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports System.Globalization
Imports System.Threading
Imports IMSCore
#End Region
Public Class frmVerResults
    ''' <summary>
    ''' The system whose sites and controllers are shown and verified; set by Init or by
    ''' SystemObject.
    ''' </summary>
    Private WithEvents _priam As IMMSSystem
    ''' <summary>
    ''' Created in Init; its included-controller list is refilled on each run, and its controllers'
    ''' per-day emulated bands are the source of every simulated event.
    ''' </summary>
    Private WithEvents _analysisMGR As AnalysisManager
    Private _ctlRoot As CommanderTreenode
    ''' <summary>
    ''' Read by the tree-check and day-count handlers, which return at once when it is set; Init
    ''' holds it True while the tree is filled.
    ''' </summary>
    Private Suspend_updates As Boolean
    ''' <summary>
    ''' Every handler in the form passes its caught exception here along with True.
    ''' </summary>
    Private aUnexpectedExceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmVerResults")
    ''' <summary>
    ''' Every violation found during a run, in the order it was recorded; replaced at the start of
    ''' BeginVerification and turned into grid rows by populateGrid.
    ''' </summary>
    Private _VerificviosnViolations As VerificationViolations
    ''' <summary>
    ''' Grid rows wrapping the violations; populateGrid only appends to it, so it is replaced before
    ''' each run to keep rows from an earlier run out of the grid.
    ''' </summary>
    Private _VerificaitonItems As modGUISupport.VerificationItems = New modGUISupport.VerificationItems
    ''' <summary>
    ''' True only during the first simulated minute of VerifyRegularProgramEvents and read by
    ''' VerifyObjectStatuses.
    ''' </summary>
    Private _isACCTestMode As Boolean = False
    ''' <summary>
    ''' The checked controllers of the latest run; VerifyObjectStatuses searches it by controller
    ''' ID.
    ''' </summary>
    Private _VerifiableControllers As ICollection
    ''' <summary>
    ''' Objects handed to the Gantt container: the system first, then each site once, each site
    ''' ahead of its controllers.
    ''' </summary>
    Private _verifiableObjects As New List(Of GenericCommManager.mdlDeclarations.ISystemDevice)
    ''' <summary>
    ''' The checked controllers chosen by ConnectedPICSVerification.
    ''' </summary>
    Private _includedControllers As ICollection

    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            ' Centers the form and gives it a starting size of 870 by 653 pixels.
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Size = New Size(870, 653)
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Must be called once before any verification. It stores the system, builds a fresh
    ''' AnalysisManager for it, limits the start date to today through 31 days ahead, and fills the
    ''' controller tree, with Suspend_updates held True around the fill and cleared afterwards.
    ''' </summary>
    Public Sub Init(ByVal sysObj As IMMSSystem)
        Try
            Me._priam = sysObj
            Me._analysisMGR = New AnalysisManager(sysObj, Nothing)
            Suspend_updates = True
            dtStartDate.Value = Now.Date
            dtStartDate.MinDate = Now.Date
            dtStartDate.MaxDate = Now.Date.AddDays(31)

            PopulateCtlTree()

            Suspend_updates = False
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Setting this property alone neither rebuilds the tree nor replaces the analysis manager;
    ''' only Init does both.
    ''' </summary>
    Public Property SystemObject() As IMMSSystem
        Get
            Return Me._priam
        End Get
        Set(ByVal Value As IMMSSystem)
            Me._priam = Value
        End Set
    End Property

    ''' <summary>
    ''' Resets the verification flags on the system, its sites and their controllers, so a new run
    ''' starts at zero flow with no open violation, and gives each site and controller an empty
    ''' violation list to record into. Returns only the checked controllers, each once.
    ''' </summary>
    Private Function determineVerificationLists() As ICollection
        Try
            ' An empty tree yields Nothing rather than an empty collection.
            If TreeView1.Nodes.Count = 0 Then Return Nothing
            ' The tree is three levels deep as PopulateCtlTree builds it: Nodes(0) is the system,
            ' its children are sites and their children are controllers. The loops below rely on
            ' this shape.
            Dim sysNode As CommanderTreenode = TreeView1.Nodes(0)

            ' The system reset has its own empty handler, so a failure there is ignored and the
            ' sites are still reset. Unlike sites and controllers, the system gets no new
            ' Violations list here.
            Try
                CType(sysNode.IMMSItem, IVerify).Ver_FlowViolation = False
                CType(sysNode.IMMSItem, IVerify).Ver_IsRunning = False
                CType(sysNode.IMMSItem, IVerify).Ver_SimFlow = 0
                CType(sysNode.IMMSItem, IVerify).Ver_WindowViolation = False
            Catch ex As Exception
            End Try

            Dim sites As TreeNodeCollection = sysNode.Nodes

            Dim VerifyControllerArry As ArrayList = New ArrayList
            For Each siteNode As CommanderTreenode In sites
                CType(siteNode.IMMSItem, IVerify).Ver_FlowViolation = False
                CType(siteNode.IMMSItem, IVerify).Ver_IsRunning = False
                CType(siteNode.IMMSItem, IVerify).Ver_SimFlow = 0
                CType(siteNode.IMMSItem, IVerify).Ver_WindowViolation = False
                CType(siteNode.IMMSItem, IVerify).Violations = New VerificationViolations

                For Each ctlNode As CommanderTreenode In siteNode.Nodes
                    CType(ctlNode.IMMSItem, IVerify).Ver_FlowViolation = False
                    CType(ctlNode.IMMSItem, IVerify).Ver_IsRunning = False
                    CType(ctlNode.IMMSItem, IVerify).Ver_SimFlow = 0
                    CType(ctlNode.IMMSItem, IVerify).Ver_WindowViolation = False
                    CType(ctlNode.IMMSItem, IVerify).Violations = New VerificationViolations
                    ' Only checked controller nodes are chosen, though unchecked ones are still
                    ' reset. Contains keeps a controller that appears under two nodes from being
                    ' added twice.
                    If ctlNode.Checked Then
                        If Not VerifyControllerArry.Contains(ctlNode.IMMSItem) Then VerifyControllerArry.Add(ctlNode.IMMSItem)
                    End If
                Next
            Next

            ' The analysis manager's list is cleared and refilled, so SimEventArrayFromAnalysisMGR
            ' draws events from exactly the controllers chosen here.
            _analysisMGR.InludedControllers.Clear()
            If VerifyControllerArry.Count > 0 Then _analysisMGR.InludedControllers.AddRange(VerifyControllerArry)

            Return VerifyControllerArry
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Sets the node and, depth first, every node below it to the same checked state.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Try
            Dim node As TreeNode
            treeNode.Checked = nodeChecked

            For Each node In treeNode.Nodes
                CheckAllChildNodes(node, nodeChecked)
            Next
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Carries a check change down to every descendant and then one level up. The parent becomes
    ''' checked when all its children are checked, unchecked when none are, and is left as it was
    ''' when only some are. Example: a site has three controllers, two checked, and the third is now
    ''' checked, so the count reaches 3 and the site becomes checked.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCheck
        Try

            If Suspend_updates = True Then Exit Sub
            Suspend_updates = True

            Dim currrentNode As TreeNode = e.Node
            Dim currentChecked As Boolean = currrentNode.Checked
            If currrentNode.Nodes.Count > 0 Then
                Dim childNode As TreeNode
                For Each childNode In currrentNode.Nodes
                    CheckAllChildNodes(childNode, currentChecked)
                Next
            End If

            ' The count includes the node that was just changed, since it is one of the parent's
            ' children.
            Dim childcheckedcount As Int16
            'check if parent node needs to be checked.
            If Not currrentNode.Parent Is Nothing Then
                Dim child As TreeNode
                For Each child In currrentNode.Parent.Nodes()
                    If child.Checked Then childcheckedcount += 1
                Next
                Suspend_updates = True
                If childcheckedcount = currrentNode.Parent.Nodes.Count Then
                    currrentNode.Parent.Checked = True
                ElseIf childcheckedcount = 0 Then
                    currrentNode.Parent.Checked = False
                End If
            End If

        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            Suspend_updates = False
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the tree from _priam: the system as the checked root, each site as a checked child,
    ''' and each controller not of type None as a checked grandchild. EndUpdate sits in Finally, so
    ''' redrawing resumes even when _priam is Nothing or a step throws.
    ''' </summary>
    Private Sub PopulateCtlTree()
        Try
            Dim ctr As SiteBase
            TreeView1.BeginUpdate()
            TreeView1.Nodes.Clear()
            If _priam Is Nothing Then Exit Try

            Dim sysRoot As CommanderTreenode = New CommanderTreenode(CType(_priam, IIMMSCommander))

            TreeView1.Nodes.Add(sysRoot)
            sysRoot.IMMSItem = _priam
            sysRoot.Checked = True
            For Each ctr In _priam.SystemSites
                ProcessSegment(sysRoot, ctr)
            Next


        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            TreeView1.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one checked site node under the system root and then one node per controller.
    ''' Controllers whose type is None get no node, so they can never be chosen for verification.
    ''' </summary>
    Private Sub ProcessSegment(ByVal ctlSysRoot As CommanderTreenode, ByRef sitePointer As SiteBase)
        Try
            Dim ctrlsislot As CommanderTreenode = New CommanderTreenode(CType(sitePointer, IIMMSCommander))


            ctlSysRoot.Nodes.Add(ctrlsislot)
            ctrlsislot.IMMSItem = sitePointer
            ctrlsislot.Checked = True
            Dim siteController As ControllerBase

            For Each siteController In sitePointer.SiteControllers
                If siteController.ControllerType <> ControllerType_e.None Then
                    Me._ctlRoot = New CommanderTreenode(CType(siteController, IIMMSCommander))
                    ProcessSiteSegment(siteController, ctrlsislot)
                End If
            Next

        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a checked node labelled with the controller's full name. EnsureVisible expands its site
    ''' and system nodes, so every controller shows once the fill is done.
    ''' </summary>
    Private Sub ProcessSiteSegment(ByRef siteController As ControllerBase, ByVal ctlSysRoot As CommanderTreenode)
        Try
            Dim controllerNode As CommanderTreenode = New CommanderTreenode(CType(siteController, IIMMSCommander))

            controllerNode.Text = siteController.FullName

            ctlSysRoot.Nodes.Add(controllerNode)
            controllerNode.IMMSItem = siteController
            controllerNode.Checked = True

            controllerNode.EnsureVisible()
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the day numbers 1 through udNumberdays; a value of 3 gives the entries 1, 2 and 3.
    ''' </summary>
    Private Sub PopulateDayComboBoxes()
        Try
            cboDayToView.Items.Clear()

            For i As Integer = 1 To CInt(udNumberdays.Value)
                cboDayToView.Items.Add(i)
            Next
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a verification over the picker's start date and the chosen number of days, then hands
    ''' the verified objects to the Gantt chart.
    ''' </summary>
    Private Sub BeginVerification()
        Try
            Dim vstartDate As Date = dtStartDate.Value.Date
            ' The end date counts the start day itself: 3 days from day D give a vEndDate of D
            ' plus 2 days.
            Dim vEndDate As Date = vstartDate.AddDays(udNumberdays.Value - 1)
            Me.Cursor = Cursors.WaitCursor
            ' Resets every device's verification flags and returns the checked controllers, which
            ' become this run's selection.
            Dim controllerCollection As ICollection = determineVerificationLists()
            _VerifiableControllers = controllerCollection
            ' Fresh violation and row lists keep results from an earlier run out of this one.
            _VerificviosnViolations = New VerificationViolations
            _VerificaitonItems = New modGUISupport.VerificationItems

            ' With no controller checked, nothing is emulated, and the grid and chart keep what
            ' they showed before.
            If controllerCollection.Count > 0 Then
                ' The emulation for the chosen controllers and range runs before any events are
                ' read from their emulators.
                _analysisMGR.InitAndRun(SystemObject, vstartDate, vEndDate, controllerCollection, Nothing, ControllerEmulation.EmulationOptions_e.VERIFICATION)

                _verifiableObjects = New List(Of GenericCommManager.mdlDeclarations.ISystemDevice)
                _verifiableObjects.Add(_priam)

                ' Each site is added once, just before its first controller, so the system, its
                ' sites and its controllers appear without duplicates.
                For Each vController As ControllerBase In controllerCollection
                    If Not _verifiableObjects.Contains(vController.Site) Then
                        _verifiableObjects.Add(vController.Site)
                    End If
                    _verifiableObjects.Add(vController)
                Next

                ' Performs the minute-by-minute check and fills the grid with what it finds.
                ProcedureToHandleRegularProgramBands(_analysisMGR)

                CtlVerificationGanttContainer1.PopulateDatabase(_verifiableObjects, 1, controllerCollection, udNumberdays.Value, vstartDate, vstartDate)
            End If
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The wait cursor set inside BeginVerification is restored here in Finally, whether or not the
    ''' run throws.
    ''' </summary>
    Private Sub btnRunVerification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunVerification.Click
        Try
            'Run the resident verification
            BeginVerification()
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Takes the same selection and analysis steps as BeginVerification, but it can be called from
    ''' another thread and it does not update the Gantt chart.
    ''' </summary>
    Private Sub ConnectedPICSVerification()
        Try
            ' Off the UI thread, the method runs itself again on the UI thread through Invoke,
            ' which blocks until that call ends, and the calling thread then leaves.
            If Me.InvokeRequired = True Then
                Me.Invoke(New RefreshDelegate(AddressOf ConnectedPICSVerification))
                Exit Sub
            Else
                ' The culture setting "usewindows", in any letter case, keeps the thread's current
                ' culture. Any other value is taken as a culture name and applied to both the UI
                ' culture and the formatting culture.
                If String.Compare(mdlApplicationFeatures.ApplicationFeaturesManager.Culture, "usewindows", True) = 0 Then
                Else
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(mdlApplicationFeatures.ApplicationFeaturesManager.Culture, False)
                    System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(mdlApplicationFeatures.ApplicationFeaturesManager.Culture, False)
                End If
            End If

            ' Unlike BeginVerification, this keeps the picker's time of day, and the end date is
            ' the start plus the full day count: 3 days from D end at D plus 3 days.
            Dim vstartDate As Date = dtStartDate.Value
            Dim vEndDate As Date = vstartDate.AddDays(udNumberdays.Value)

            'prepopulate the active, verifiable controllers first,
            'further down the pipe, the IVerify object will be set appropriately
            _includedControllers = determineVerificationLists()
            _VerifiableControllers = _includedControllers

            If _includedControllers.Count > 0 Then
                _analysisMGR.InitAndRun(SystemObject, vstartDate, vEndDate, _includedControllers, Nothing, ControllerEmulation.EmulationOptions_e.VERIFICATION)

                Me._verifiableObjects = New List(Of GenericCommManager.mdlDeclarations.ISystemDevice)
                Me._verifiableObjects.Add(_priam)

                For Each vController As ControllerBase In Me._includedControllers
                    If Not Me._verifiableObjects.Contains(vController.Site) Then
                        Me._verifiableObjects.Add(vController.Site)
                    End If
                    Me._verifiableObjects.Add(vController)
                Next

                ProcedureToHandleRegularProgramBands(_analysisMGR)
            Else
                Exit Try
            End If

        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Flattens the emulated schedule into one SimEvent per sub-event. It walks day index 0 to
    ''' NumDays minus 1, then each included controller, then each start-time band of that day. Every
    ''' event starts as PENDING, with its date, start time, duration, flow factor and IDs copied
    ''' from the sub-event, and its site ID found through the owning program's controller. The list
    ''' is sorted by SimEvent's own comparison and returned as an array; with no included
    ''' controllers the array is empty.
    ''' </summary>
    Friend Overloads Function SimEventArrayFromAnalysisMGR(ByVal a_analysisMGR As AnalysisManager) As SimEvent()
        Try
            Dim totalDays As Integer = a_analysisMGR.NumDays
            Dim SimEventlst As List(Of SimEvent) = New List(Of SimEvent)
            If Not a_analysisMGR Is Nothing AndAlso a_analysisMGR.InludedControllers.Count > 0 Then
                For i As Integer = 0 To totalDays - 1 'for each day in the date range
                    For Each rtu As IMSCore.CoreFramework.ControllerBase In a_analysisMGR.InludedControllers 'for each rtu in the system

                        For Each STPB As StartTimeProgramBand In rtu.Emulator.BandCollectionsByDay(i) 'for each stpb in the day
                            For Each event_se As EMUSubEvent In STPB.SubEvents 'for each subevent in the stpb add to the eventlst
                                Dim sevent As SimEvent = New SimEvent
                                sevent.ControllerRef = rtu
                                sevent.Duration_se = event_se.Duration
                                sevent.EventDate_se = event_se.ParentStartTimeBand.StartDate.Date
                                sevent.EventID_se = event_se.EventID
                                sevent.EventStatus_se = SimEventStatus.PENDING
                                sevent.LocalID_se = event_se.LocalID
                                sevent.ProgramLocalID_se = event_se.ProgramID
                                sevent.SiteID_se = CType(event_se.ParentStartTime.ParentProgram.ParentController.GetParentSite, IMSCore.CoreFramework.SiteBase).SiteID
                                sevent.StartTime_se = event_se.StartTimeEmulated
                                sevent.StationID_se = event_se.StationID
                                sevent.WaterFlowFactor_se = event_se.WaterFlow
                                SimEventlst.Add(sevent)
                            Next
                        Next
                    Next
                Next
            End If

            SimEventlst.Sort()
            Return SimEventlst.ToArray
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Builds the event array and, when the analysis covers at least one day, sets each event's
    ''' starting status and then runs the minute loop over NumDays times 24 hours. With zero days
    ''' nothing runs and the grid is left as it was.
    ''' </summary>
    Private Sub ProcedureToHandleRegularProgramBands(ByVal a_analysisMGR As AnalysisManager)
        Try
            'Sort the events of the analysismanager into the proper order
            'gather all of the simulation events from the day-controller structures
            'establish a lower bound and upper bound for processing this day's events. Base on time here so we can easily
            'step through in minutes.

            ' use UI values ultimately
            Dim se_lst() As SimEvent = SimEventArrayFromAnalysisMGR(a_analysisMGR)

            If a_analysisMGR.NumDays * 24 > 0 Then 'Set a total time progress bounds
                ' Here the start keeps its time of day, while the minute loop below starts at
                ' midnight of the same date.
                ProcedureToHandleRegularProgramEvents(a_analysisMGR.SystemObject, se_lst, a_analysisMGR.StartDate, a_analysisMGR.NumDays * 24) 'set the non water windows and flow violation status 

                VerifyRegularProgramEvents(a_analysisMGR.SystemObject, se_lst, a_analysisMGR.StartDate.Date, a_analysisMGR.NumDays * 24, Nothing)

            End If

        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'returns the total number of events triggered
    Private Function ProcedureToHandleRegularProgramEvents(ByRef priam As IMMSSystem, ByVal sortedEventLst_se() As SimEvent, ByVal startDate As Date, ByVal instanceLength As Long) As Long
        Try

            ' Events that start from startDate up to and including endDate (startDate plus
            ' instanceLength hours) become PENDING. Those before or after become NOT_YET_ENABLED,
            ' which the minute loop skips, and the number of those is returned. Example: starting
            ' at midnight of day D with 48 hours, an event at D+2 00:00 is still PENDING and one a
            ' minute later is not. An empty array returns 0.
            Dim endDate As Date = DateAdd("h", instanceLength, startDate)
            Dim totalEventsTriggered As Long = 0
            Dim totalEvents As Long

            For totalEvents = LBound(sortedEventLst_se) To UBound(sortedEventLst_se)
                If sortedEventLst_se(totalEvents).StartTime_se >= startDate Then
                    If sortedEventLst_se(totalEvents).StartTime_se > endDate Then
                        sortedEventLst_se(totalEvents).EventStatus_se = SimEventStatus.NOT_YET_ENABLED 'THE END IS REACHED, LET the reset take care of the event
                        totalEventsTriggered += 1
                    Else
                        sortedEventLst_se(totalEvents).EventStatus_se = SimEventStatus.PENDING 'let the loop handle the changeover
                    End If
                Else
                    sortedEventLst_se(totalEvents).EventStatus_se = SimEventStatus.NOT_YET_ENABLED 'THE BEGINNING HAS BEEN PASSED, LET the reset take care of the event
                    totalEventsTriggered += 1
                End If
            Next

            Return totalEventsTriggered
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Opens or closes a flow violation for one device at the given simulated minute. A violation
    ''' opens when the device has non-zero simulated flow above its allowed water flow, and it
    ''' closes once the flow drops strictly below that value; flow exactly equal to it keeps the
    ''' current state. The level and label come from the device's type, and an object of none of the
    ''' three types leaves them unset.
    ''' </summary>
    Friend Sub AdjustVerificationFlags(ByRef vEntity As IVerify, ByVal Id As Long, ByVal CurrentSimulationDate As Date, ByRef Verifier As CVerifyMgr, ByVal device As ISystemDevice)
        Dim levelName As String
        Dim level As ViolationLevel_e
        If TypeOf vEntity Is ControllerBase Then
            levelName = I18n.GetString("CTLL_CONTROL_272")
            level = ViolationLevel_e.ControllerLevel
        ElseIf TypeOf vEntity Is SiteBase Then
            levelName = I18n.GetString("CTLL_SITE_271")
            level = ViolationLevel_e.SiteLevel
        ElseIf TypeOf vEntity Is IMMSSystem Then
            levelName = I18n.GetString("FRMV_SYSTEM_1078")
            level = ViolationLevel_e.SystemLevel
        End If
        Try
            If Not vEntity.Ver_FlowViolation Then
                If vEntity.Ver_SimFlow <> 0 Then
                    If vEntity.Ver_SimFlow > vEntity.Ver_WaterFlow Then
                        'flow violation has started
                        vEntity.Ver_FlowViolation = True
                        vEntity.Ver_FlowViolationStart = CurrentSimulationDate
                    End If
                End If
            ElseIf vEntity.Ver_SimFlow < vEntity.Ver_WaterFlow Then
                'flow violation has ended
                vEntity.Ver_FlowViolation = False
                ' A flow violation is recorded only when it closes. One still open at the end of
                ' the interval is closed at the interval's end.
                vEntity.Ver_FlowViolationEnd = CurrentSimulationDate
                ' The violation goes both into the device's own list and into the form-wide list
                ' that the grid shows; ObjectRef links it back to the device.
                Dim returnobj As Object = vEntity.AddViolation(vEntity.ToString, Id, level, ViolationType_e.FlowViolation, vEntity.Ver_FlowViolationStart, vEntity.Ver_FlowViolationEnd)
                CType(returnobj, VerificationViolation).ObjectRef = CType(vEntity, ISystemDevice)
                Me._VerificviosnViolations.Add(returnobj)
                ' The localized labels are compared to choose the Verifier entries. A site adds
                ' two entries, one naming its own ID. A controller adds two entries naming its own
                ' ID and its site's ID. A system-level violation adds none.
                If Not Verifier Is Nothing Then
                    If levelName = I18n.GetString("CTLL_SITE_271") Then
                        Verifier.AddViolation(1, 0, CInt(Id))
                        Verifier.AddViolation(0, 0, 1)
                    ElseIf levelName = I18n.GetString("CTLL_CONTROL_272") Then
                        Verifier.AddViolation(2, 0, CInt(Id))
                        Verifier.AddViolation(1, 0, CType(device, ControllerBase).Site.SiteID)
                    End If
                End If
            End If
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Tells whether any window in the given list applies to the controller and is active at
    ''' checkTime. A window applies when it is system-wide, when it is a site or site group whose
    ''' DeviceId equals the controller's site ID, or when it is a controller or controller group
    ''' whose DeviceId equals the controller ID. A window counts only while the controller is
    ''' running, so an idle controller never breaks one. The search stops at the first active
    ''' window, and an empty list gives False.
    ''' </summary>
    Private Function NonWaterWindowsActive(ByRef windows As NonWaterWindows, ByRef rtu As ControllerBase, ByVal checkTime As Date) As Boolean
        Try
            Dim isActive As Boolean = False
            For Each nww As NonWaterWindow In windows
                Dim vItem As IVerify
                Dim isApplicable As Boolean = False
                If nww.DeviceType = DeviceType_e.SYSTEM Then
                    isApplicable = True
                End If
                If (nww.DeviceType = DeviceType_e.SITE_GROUP Or nww.DeviceType = DeviceType_e.SITE) And nww.DeviceId = rtu.Site.SiteID Then
                    isApplicable = True
                End If
                If (nww.DeviceType = DeviceType_e.CONTROLLER_GROUP Or nww.DeviceType = DeviceType_e.CONTROLLER) And nww.DeviceId = rtu.ControllerID Then
                    isApplicable = True
                End If
                If isApplicable Then
                    vItem = rtu
                    If vItem.Ver_IsRunning AndAlso nww.IsActiveAtTime(checkTime, checkTime) Then
                        isActive = True
                        Exit For
                    End If
                End If
            Next
            Return isActive
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Checks the system, site and controller window lists in that order and returns -1 at the
    ''' first hit. With no hit the function ends without Return and yields 0. The caller converts
    ''' the result to Boolean, so -1 reads as True and 0 as False.
    ''' </summary>
    Private Function nonWaterWindowViolationExists(ByRef sysObj As IMMSSystem, ByRef rtu As ControllerBase, ByVal checkTime As Date) As Long
        Dim isActive As Boolean
        Try
            'system wide windows
            isActive = NonWaterWindowsActive(sysObj.NonWaterWindows, rtu, checkTime)
            If isActive Then
                Return -1
            End If
            'site windows
            isActive = NonWaterWindowsActive(rtu.Site.SiteNonWaterWindows, rtu, checkTime)
            If isActive Then
                Return -1
            End If
            'controller windows
            isActive = NonWaterWindowsActive(rtu.ControllerNonWaterWindows, rtu, checkTime)
            If isActive Then
                Return -1
            End If
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Tells whether a running start of an ACC program overlaps its non-water window, comparing
    ''' times of day only. windowStart and windowEnd are handed back to the caller as times of day.
    ''' Each run lasts TotalProgramRunTimePerStart seconds from its start time and is cut to minutes
    ''' by ToShortTimeString. The first start time that is not off decides the result; when every
    ''' start time is off, False is returned.
    ''' </summary>
    Private Function ACCProgramIsInOperation(ByVal prg As ACCProgram, ByRef windowStart As Date, ByRef windowEnd As Date) As Boolean
        Dim result As Boolean
        Try
            windowStart = CDate(prg.NonWaterWindowACC.StartTime.ToShortTimeString)
            windowEnd = CDate(prg.NonWaterWindowACC.EndTime.ToShortTimeString)
            For Each progStartTime As ControllerEmulation.StartTime In CType(prg, ProgramBase).ProgramStartTimes
                If Not progStartTime.IsOFF() Then
                    If prg.TotalProgramRunTimePerStart > 0 Then
                        Dim runStart As Date = CDate(progStartTime.StartTime)
                        Dim runEnd As Date = DateAdd(DateInterval.Second, prg.TotalProgramRunTimePerStart, CDate(progStartTime.StartTime))
                        runEnd = CDate(runEnd.ToShortTimeString)
                        ' For a window within one day and a run also within one day, the two
                        ' overlap unless the window ends before the run starts or begins after the
                        ' run ends, so a window that ends exactly at the run's start still counts.
                        ' For a run that crosses midnight, only a window lying wholly between the
                        ' run's end and its next start is clear.
                        If windowStart < windowEnd Then
                            If runStart < runEnd Then
                                If (windowStart < runStart And windowEnd < runStart) Or (windowStart > runEnd And windowEnd > runEnd) Then
                                    Return False
                                End If
                                Return True
                            End If
                            If windowStart > runEnd And windowStart < runStart And (windowEnd > runEnd And windowEnd < runStart) Then
                                Return False
                            End If
                            Return True
                        End If
                        ' For a window that crosses midnight, or whose start equals its end, a run
                        ' within one day is clear only when it lies wholly between the window's
                        ' end and its next start. Example: a window from 22:00 to 06:00 and a run
                        ' from 07:00 to 08:00 give False. When both cross midnight the result is
                        ' always True.
                        If runStart < runEnd Then
                            If runStart > windowEnd And runStart < windowStart And (runEnd > windowEnd And runEnd < windowStart) Then
                                Return False
                            End If
                            Return True
                        End If
                        Return True
                    End If
                    ' Reached only when the program has no positive run time. Since that run time
                    ' is the same for every start time, each start that is not off ends here and
                    ' False is returned.
                    result = False
                End If
            Next
            Return result
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ' make sure that the class's critical values are set appropriately
    ' in the BeginVerification() and ConnectedPICSVerification() methods 
    ' before calling this function
    Private Sub VerifyObjectStatuses(ByRef AnalysisMgrObject As IMMSSystem, ByVal CurrentSimulationDate As Date, Optional ByVal Verifier As CVerifyMgr = Nothing)
        ' Runs the status checks for one simulated minute, after the event pass has updated the
        ' flows. For each controller not of type None, it updates the flow violation and then the
        ' non-water-window violation. After all controllers, it updates each site's flow
        ' violation.
        Try
            For Each aSite As SiteBase In AnalysisMgrObject.SystemSites
                For Each rtu As ControllerBase In aSite.SiteControllers
                    If Not rtu.ControllerType = ControllerType_e.None Then
                        If Not rtu.ControllerType = ControllerType_e.None Then

                            AdjustVerificationFlags(rtu, rtu.ControllerID, CurrentSimulationDate, Verifier, rtu)
                            Dim forceOff As Boolean = nonWaterWindowViolationExists(AnalysisMgrObject, rtu, CurrentSimulationDate)
                            ' A window violation opens at the first minute a window applies. It
                            ' stays open, with nothing more recorded, until the first minute no
                            ' window applies, and only then is it recorded.
                            If Not rtu.Ver_WindowViolation Then
                                If forceOff Then
                                    rtu.Ver_WindowViolation = True
                                    rtu.Ver_WindowViolationStart = CurrentSimulationDate
                                End If
                            Else
                                If Not forceOff Then
                                    'violation has ended
                                    rtu.Ver_WindowViolation = False
                                    rtu.Ver_WindowViolationEnd = CurrentSimulationDate


                                    ' Only intervals whose end is not before their start are
                                    ' recorded.
                                    If rtu.Ver_WindowViolationEnd >= rtu.Ver_WindowViolationStart Then
                                        Dim returnobj As Object
                                        returnobj = rtu.AddViolation(rtu.ToString, rtu.ControllerID, ViolationLevel_e.ControllerLevel, ViolationType_e.NonWaterWindowViolation, rtu.Ver_WindowViolationStart, rtu.Ver_WindowViolationEnd)
                                        CType(returnobj, VerificationViolation).ObjectRef = rtu
                                        Me._VerificviosnViolations.Add(returnobj)
                                        If Not Verifier Is Nothing Then
                                            Verifier.AddViolation(1, 1, rtu.Site.SiteID) 'add a nonwaterwindow and safe disribution to verifier
                                            Verifier.AddViolation(2, 1, rtu.ControllerID) 'add a nonwaterwindow and safe disribution to verifier
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            AdjustVerificationFlags(rtu, rtu.ControllerID, CurrentSimulationDate, Verifier, rtu)
                            If _isACCTestMode Then
                                Dim isVerifiableController As Boolean = False
                                For Each obj As ControllerBase In _VerifiableControllers
                                    If TypeOf obj Is ACCController AndAlso CType(obj, ACCController).ControllerID = rtu.ControllerID Then
                                        isVerifiableController = True
                                        Exit For
                                    End If
                                Next
                                If isVerifiableController Then
                                    For Each prg As ProgramBase In rtu.ProgramsList
                                        If CType(prg, ACCProgram).NonWaterWindowACC.InUse AndAlso prg.RunsToday(CurrentSimulationDate) Then
                                            Dim startdate As Date
                                            Dim enddate As Date
                                            If ACCProgramIsInOperation(prg, startdate, enddate) Then
                                                For i As Integer = 1 To udNumberdays.Value 'This should create a violation for the number of days to verify
                                                    'adds a violation for the program
                                                    Dim intermediateViolation As VerificationViolation = New VerificationViolation()
                                                    intermediateViolation.EntityName = rtu.ControllerName & "-" & prg.ProgramName
                                                    intermediateViolation.ObjectRef = rtu
                                                    ' Entries are placed relative to the first simulated
                                                    ' day, so entry 1 falls on it. startdate holds only a time
                                                    ' of day.
                                                    Dim daysToSunday As Integer = DateDiff(DateInterval.Day, startdate.Date, CurrentSimulationDate.Date) - 1 'calc days between the simulation start and startdate of acc program run
                                                    Dim startdatenew As Date
                                                    Dim EndDateNew As Date
                                                    If startdate > enddate Then
                                                        startdatenew = DateAdd(DateInterval.Day, daysToSunday + i, startdate)
                                                        EndDateNew = DateAdd(DateInterval.Day, daysToSunday + i + 1, enddate)
                                                    Else
                                                        startdatenew = DateAdd(DateInterval.Day, daysToSunday + i, startdate)
                                                        EndDateNew = DateAdd(DateInterval.Day, daysToSunday + i, enddate)
                                                    End If

                                                    intermediateViolation.ViolationStart = startdatenew
                                                    intermediateViolation.ViolationEnd = EndDateNew
                                                    intermediateViolation.ViolationLevel = ViolationLevel_e.ProgramLevel
                                                    intermediateViolation.ViolationType = ViolationType_e.NonWaterWindowViolation
                                                    Me._VerificviosnViolations.Add(intermediateViolation)
                                                Next
                                                If Not Verifier Is Nothing Then
                                                    Verifier.AddViolation(1, 1, rtu.Site.SiteID) 'add a nonwaterwindow and safe disribution to verifier
                                                    Verifier.AddViolation(2, 1, rtu.ControllerID) 'add a nonwaterwindow and safe disribution to verifier
                                                End If

                                            End If
                                        End If
                                    Next
                                    isVerifiableController = False
                                End If
                            End If
                        End If
                    End If
                Next
            Next

            'verify system sites only
            For Each aSite As SiteBase In AnalysisMgrObject.SystemSites
                ' Sites are checked after their controllers. A site's simulated flow is the sum
                ' that the event pass added for all of its controllers' running events.
                AdjustVerificationFlags(aSite, aSite.SiteID, CurrentSimulationDate, Verifier, aSite)
            Next

        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Called for a controller and then for its site, once for each event that starts or ends.
    ''' </summary>
    Private Sub AdjustVerificationFlags(ByRef vEntity As IVerify, ByVal Id As Long, Optional ByVal isOff As Boolean = False)
        Try

            If isOff Then
                Id = Id * -1
            End If

            ' Id carries a flow amount in this overload, not a device id. Turning on adds it and
            ' turning off subtracts it: on 10, on 5, then off 10 leaves 5. Ver_IsRunning stays
            ' set while flow remains after an event ends.
            vEntity.Ver_SimFlow = vEntity.Ver_SimFlow + Id
            ' Turning on always marks the device as running, even when the amount is zero.
            vEntity.Ver_IsRunning = Not (isOff) OrElse vEntity.Ver_SimFlow <> 0
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Applies, for one simulated minute, every event whose start or end has been reached, and
    ''' scans the whole array on each call. A PENDING event whose start has come adds its flow
    ''' factor to its controller and to the controller's site, and is given status 2. An ACTIVE
    ''' event whose end has come subtracts that factor and is given status 4. FINISHED and
    ''' NOT_YET_ENABLED events are skipped, and an empty array returns at once.
    ''' </summary>
    Private Sub AdjustVerificationFlags(ByRef systemObject As IMMSSystem, ByVal CurrentSimulationDate As Date, ByVal SimEvents() As SimEvent)
        Try
            'adjust the top level system object################################################## Too Early, Off by a day 
            'NOTE: THIS CODE DOESN'T COVER THE EDGE CONDITION OF A SINGLE DEVICE, THE END TIME OF WHICH OCCURS
            'WITHIN THE RANGE OF A SIMULATION TIMESTAMP. THEREFORE, THAT DEVICE'S EFFECT IS OMITTED FROM ITS VALUES
            'IF, AND ONLY IF, ONLY THAT DEVICE OPERATES DURING THIS TIME.
            'THIS HAS TO BE DETERMINED AS EACH OBJECT ITEM GETS AN EVENT CHANGE.
            If SimEvents.Length = 0 Then Exit Sub
            Dim i As Long
            Dim vON As Boolean = False
            Dim CVDRtu As IVerify
            Dim CVDSite As IVerify
            Dim intimestep As Long
            For i = 0 To SimEvents.Length - 1
                Dim isEvent_se As Boolean = False
                Select Case SimEvents(i).EventStatus_se
                    Case SimEventStatus.ACTIVE
                        ' The end is the start plus Duration_se divided by 60, taken as minutes,
                        ' so a Duration_se of 900 ends the event 15 minutes after it starts.
                        Dim EndTime_se As Date = DateAdd("n", SimEvents(i).Duration_se / 60, SimEvents(i).StartTime_se)
                        If CurrentSimulationDate >= EndTime_se Then 'the current time is later than the end of the simulated event, thus deactivate it
                            intimestep = 4
                            ' vON set here means the flow is removed; it is passed on as the isOff
                            ' argument.
                            vON = True
                            isEvent_se = True
                        End If
                    Case SimEventStatus.PENDING
                        If CurrentSimulationDate >= SimEvents(i).StartTime_se Then 'equal or later is activation time
                            intimestep = 2
                            vON = False
                            isEvent_se = True
                        End If
                    Case SimEventStatus.FINISHED
                        isEvent_se = False
                    Case SimEventStatus.NOT_YET_ENABLED
                        isEvent_se = False
                End Select

                'Set the start or end time of the controller simulated event
                'and add the flow factor to the controller and its parent site
                If isEvent_se Then
                    ' The new numeric status is written into the array passed by reference, so
                    ' later minutes see the event in its new state.
                    SimEvents(i).EventStatus_se = intimestep
                    CVDRtu = SimEvents(i).ControllerRef
                    AdjustVerificationFlags(CVDRtu, CLng(SimEvents(i).WaterFlowFactor_se), vON)
                    ' The site is reached through the controller, so a site's flow rises and falls
                    ' with every event of each of its controllers.
                    CVDSite = CType(CVDRtu, ControllerEmulation.IController).GetParentSite
                    AdjustVerificationFlags(CVDSite, CLng(SimEvents(i).WaterFlowFactor_se), vON)
                End If

            Next

        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps each recorded violation in a grid row and binds the rows to the grid. With no
    ''' violations the grid is unbound and the no-violations label is brought to the front.
    ''' </summary>
    Private Sub populateGrid()
        Try
            If Me._VerificviosnViolations.Count > 0 Then
                'order Priam and Site in the PARENT/CHILD relationship for drawing convenience
                'populate the List Of VerificationItems with this to establish proper hierachy
                Dim vtem As modGUISupport.VerificationItem
                Dim violation As IMSCore.CoreFramework.VerificationViolation

                For Each violation In Me._VerificviosnViolations
                    vtem = New modGUISupport.VerificationItem(violation)
                    Me._VerificaitonItems.Add(vtem)
                Next

                UltraGrid1.DataSource = _VerificaitonItems
                lblNoViolations.Visible = False

            Else
                UltraGrid1.DataSource = Nothing

                lblNoViolations.Visible = True
                lblNoViolations.BringToFront()
            End If

        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    'steps through the verification interval minute by minute, applying the event changes
    'and checking the device statuses, then shows the results
    Private Sub VerifyRegularProgramEvents(ByRef priam As IMMSSystem, ByRef sortedEventLst_se() As SimEvent, ByVal startDate As Date, Optional ByVal instanceLength As Long = 24, Optional ByVal Verifier As CVerifyMgr = Nothing)
        Try
            Dim minuteIndex As Long
            Dim simulationTime As Date
            Dim endDate As Date = DateAdd("h", instanceLength, startDate)
            simulationTime = startDate
            ' Example: with instanceLength 24 the loop runs 1440 times, from startDate through
            ' startDate plus 23:59, and leaves simulationTime at startDate plus 24 hours for the
            ' closing pass. The loop stops only when the index equals totalMinutes exactly, so it
            ' needs a positive length, which ProcedureToHandleRegularProgramBands checks before
            ' calling.
            Dim totalMinutes As Long = DateDiff("n", simulationTime, endDate)
            minuteIndex = 0
            Do While minuteIndex <> totalMinutes
                If minuteIndex = 0 Then
                    _isACCTestMode = True
                Else
                    _isACCTestMode = False
                End If
                ' Event changes are applied before the status check, so each minute's checks see
                ' the flows of events that start or end in that minute.
                AdjustVerificationFlags(priam, simulationTime, sortedEventLst_se)
                VerifyObjectStatuses(priam, simulationTime, Verifier)
                simulationTime = DateAdd("n", 1, simulationTime)
                minuteIndex += 1
            Loop
            CloseOpenViolations(priam, simulationTime, Verifier)
            populateGrid()
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clears each controller's running flag and flow and each site's flow, then runs one status
    ''' pass at endTime. Open flow violations close wherever the allowed flow is above zero, and
    ''' window violations close because an idle controller matches no window. Both take endTime as
    ''' their end.
    ''' </summary>
    Private Sub CloseOpenViolations(ByRef priam As IMMSSystem, ByVal endTime As Date, ByVal Verifier As CVerifyMgr)
        Try
            ' With all flow off, one more status pass closes and records what is still open.
            _isACCTestMode = False
            For Each aSite As SiteBase In priam.SystemSites
                For Each rtu As ControllerBase In aSite.SiteControllers
                    CType(rtu, IVerify).Ver_IsRunning = False
                    CType(rtu, IVerify).Ver_SimFlow = 0
                Next
                CType(aSite, IVerify).Ver_SimFlow = 0
            Next
            VerifyObjectStatuses(priam, endTime, Verifier)
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the day list whenever the day count changes, except while updates are suspended.
    ''' </summary>
    Private Sub udNumberdays_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udNumberdays.ValueChanged
        Try
            If Suspend_updates = True Then Exit Sub
            PopulateDayComboBoxes()
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Orders the five violation columns and gives each one a fifth of the grid's current width;
    ''' turning auto-fit off keeps those widths. The layout is skipped when no data source is bound.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        Try
            If Not UltraGrid1.DataSource Is Nothing Then
                UltraGrid1.DisplayLayout.Bands(0).Columns("entityname").Header.VisiblePosition = 1
                UltraGrid1.DisplayLayout.Bands(0).Columns("entityname").Width = UltraGrid1.Width * 0.2
                UltraGrid1.DisplayLayout.Bands(0).Columns("violationtype").Header.VisiblePosition = 2
                UltraGrid1.DisplayLayout.Bands(0).Columns("violationtype").Width = UltraGrid1.Width * 0.2
                UltraGrid1.DisplayLayout.Bands(0).Columns("violationlevel").Header.VisiblePosition = 3
                UltraGrid1.DisplayLayout.Bands(0).Columns("violationlevel").Width = UltraGrid1.Width * 0.2
                UltraGrid1.DisplayLayout.Bands(0).Columns("violationstart").Header.VisiblePosition = 4
                UltraGrid1.DisplayLayout.Bands(0).Columns("violationstart").Width = UltraGrid1.Width * 0.2
                UltraGrid1.DisplayLayout.Bands(0).Columns("violationend").Header.VisiblePosition = 5
                UltraGrid1.DisplayLayout.Bands(0).Columns("violationend").Width = UltraGrid1.Width * 0.2

                UltraGrid1.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.None

            End If
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            aUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Parameterless delegate that ConnectedPICSVerification uses to run itself again on the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub RefreshDelegate()
End Class
