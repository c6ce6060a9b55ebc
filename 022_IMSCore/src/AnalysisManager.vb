' Runs controller emulations over a date range, either for a collection of controllers the caller
' passes in or for a controller, a site or the whole system chosen through SiteOption and
' ControllerOption. The collection overload of InitAndRun copies its arguments into the properties
' and hands off to RunAnalysisForSelectedControllers. The other overload hands off to RunAnalysis
' with continuous emulation. Each run recomputes NumDays as an inclusive day count, and
' InludedControllers keeps the controllers of the last run. FlowUnit follows the system's water
' flow unit: it is set on construction and in InitAndRun, and refreshed whenever the assigned
' system raises UnitsChanged.
Option Strict On
Option Explicit On 
Imports System.Threading
Imports L337Toolkit
Imports GenericCommManager
Imports ControllerEmulation


Public Class AnalysisManager

    Public Enum EnumWaterOrDuration
        eWater = 1
        eDuration = 2
    End Enum

    Private m_dStartDate As Date
    Private m_dEndDate As Date
    Private m_oOption1 As Object 'this is the site object or when in controller mode will be the controller object only
    ''' <summary>
    ''' Controller chosen for analysis. RunAnalysis runs only this controller when it is set
    ''' together with a site, or on its own when no site is set.
    ''' </summary>
    Private m_oOption2 As Object
    ''' <summary>
    ''' WithEvents lets SystemObject_UnitsChanged receive UnitsChanged from whichever system is
    ''' currently assigned through SystemObject.
    ''' </summary>
    Private WithEvents _system As CoreFramework.IMMSSystem
    Private m_iFlowUnit As ControllerEmulation.FlowUnit_e
    Private m_iTimeUnit As ControllerEmulation.TimeUnit_e
    Private m_lAnalysisType As IMMSEnums.AnalysisType_e = IMMSEnums.AnalysisType_e.Flow
    Private m_oNotifGUI As ControllerEmulation.NotifyGUI
    ''' <summary>
    ''' Controllers of the last run. RunAnalysis replaces this with a new list, while the collection
    ''' InitAndRun clears and refills the same instance.
    ''' </summary>
    Private m_lInlCtrls As ArrayList = New ArrayList
    Private m_iNumDays As Integer
    Private m_iCost As Single
    ''' <summary>
    ''' Starts at 1; this class only stores and returns it.
    ''' </summary>
    Private m_iCostFactor As Single = 1
    ''' <summary>
    ''' Optional callback. When set, RunAnalysisForSelectedControllers hands each controller to it
    ''' instead of running the emulator directly.
    ''' </summary>
    Private eEmVAnalysisOverview As IMMSDelegates.AnalysisOverviewEmulatorDelegate
    Private EcHandler As New UnexpectedExceptionHandler("IMMSTools")

    Public Property NumDays() As Integer
        Get
            Return Me.m_iNumDays
        End Get
        Set(ByVal Value As Integer)
            Me.m_iNumDays = Value
        End Set
    End Property

    ''' <summary>
    ''' FlowUnit is copied only when a system is given; otherwise it keeps the enum's default value.
    ''' </summary>
    Public Sub New(ByVal priam As CoreFramework.IMMSSystem, Optional ByVal guiCallback As ControllerEmulation.NotifyGUI = Nothing)

        Me.SystemObject = priam
        If priam IsNot Nothing Then Me.FlowUnit = priam.WaterFlowUnit
        ' DateValue of the short date string drops the time of day, so start and end are both
        ' midnight today and an unchanged run covers one day.
        Me.StartDate = DateValue(Now.ToShortDateString) 'default start and end to current day
        Me.EndDate = DateValue(Now.ToShortDateString)
        Me.m_oNotifGUI = guiCallback
    End Sub

    Public Property CostFactor() As Single
        Get
            Return Me.m_iCostFactor
        End Get
        Set(ByVal Value As Single)
            m_iCostFactor = Value
        End Set
    End Property

    Public Property Cost() As Single
        Get
            Return Me.m_iCost
        End Get
        Set(ByVal Value As Single)
            Me.m_iCost = Value
        End Set
    End Property

    ''' <summary>
    ''' ctlrs must not be Nothing: ArrayList.AddRange throws on it, and the exception reaches the
    ''' handler before any emulation starts.
    ''' </summary>
    Public Sub InitAndRun(ByVal priam As CoreFramework.IMMSSystem, ByVal stDate As Date, ByVal endDate As Date, ByVal ctlrs As ICollection, ByVal emuDel As IMMSDelegates.AnalysisOverviewEmulatorDelegate, ByVal emuOpt As ControllerEmulation.EmulationOptions_e)
        Try

            SystemObject = priam
            StartDate = stDate
            EndDate = endDate
            If priam IsNot Nothing Then Me.FlowUnit = priam.WaterFlowUnit
            ' The delegate stays stored after this call, so later direct calls to
            ' RunAnalysisForSelectedControllers still route through it.
            EmuDelegate = emuDel

            Me.m_lInlCtrls.Clear()
            ' Keeping a copy lets a later RunAnalysisForSelectedControllers call with no
            ' collection rerun the same controllers.
            Me.m_lInlCtrls.AddRange(ctlrs)

            RunAnalysisForSelectedControllers(stDate, endDate, emuOpt, ctlrs)

        Catch ex As Exception
            EcHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Emulation is always continuous here; the processed controllers are recorded by RunAnalysis.
    ''' </summary>
    Public Sub InitAndRun(ByVal priam As CoreFramework.IMMSSystem, ByVal stDate As Date, ByVal endDate As Date, ByVal siteOpt As Object, ByVal ctlrOpt As Object)
        Try

            SystemObject = priam
            StartDate = stDate
            EndDate = endDate
            SiteOption = siteOpt
            ControllerOption = ctlrOpt
            If priam IsNot Nothing Then Me.FlowUnit = priam.WaterFlowUnit
            RunAnalysis(EmulationOptions_e.Continuous)

        Catch ex As Exception
            EcHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Property SystemObject() As CoreFramework.IMMSSystem
        Get
            Return Me._system
        End Get
        Set(ByVal Value As CoreFramework.IMMSSystem)
            Me._system = Value
        End Set
    End Property

    Public Property StartDate() As Date
        Get
            Return Me.m_dStartDate
        End Get
        Set(ByVal Value As Date)
            Me.m_dStartDate = Value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            Return Me.m_dEndDate
        End Get
        Set(ByVal Value As Date)
            Me.m_dEndDate = Value
        End Set
    End Property

    Public Property FlowUnit() As FlowUnit_e
        Get
            Return Me.m_iFlowUnit
        End Get
        Set(ByVal Value As FlowUnit_e)
            Me.m_iFlowUnit = Value
        End Set
    End Property

    Public Property TimeUnit() As TimeUnit_e
        Get
            Return Me.m_iTimeUnit
        End Get
        Set(ByVal Value As TimeUnit_e)
            Me.m_iTimeUnit = Value
        End Set
    End Property

    Public Property AnalysisType() As IMMSEnums.AnalysisType_e
        Get
            Return Me.m_lAnalysisType
        End Get
        Set(ByVal value As IMMSEnums.AnalysisType_e)
            Me.m_lAnalysisType = value
        End Set
    End Property

    Public Property SiteOption() As Object
        Get
            Return Me.m_oOption1
        End Get
        Set(ByVal Value As Object)
            Me.m_oOption1 = Value
        End Set
    End Property

    Public Property ControllerOption() As Object
        Get
            Return Me.m_oOption2
        End Get
        Set(ByVal Value As Object)
            Me.m_oOption2 = Value
        End Set
    End Property

    Public ReadOnly Property InludedControllers() As ArrayList
        Get
            Return Me.m_lInlCtrls
        End Get
    End Property

    ''' <summary>
    ''' Reuses each controller's existing emulator rather than replacing it, so only its dates and
    ''' option change. RunEmulator receives the original stDate and endDate as strings, with any
    ''' time of day they carry, while the emulator's StartDate and EndDate hold the truncated dates.
    ''' </summary>
    Public Sub RunAnalysisForSelectedControllers(ByVal stDate As Date, ByVal endDate As Date, ByVal emuOpt As ControllerEmulation.EmulationOptions_e, Optional ByVal iCtlrs As ICollection = Nothing)
        Try

            Me.StartDate = stDate.Date
            Me.EndDate = endDate.Date

            ' Inclusive day count: 1st to 3rd gives DateDiff 2, plus 1 is 3; Abs makes reversed
            ' dates give 3 as well.
            Me.NumDays = CInt(Math.Abs(DateDiff(DateInterval.Day, Me.StartDate.Date, Me.EndDate.Date)) + 1)

            'no list given so try to use internal list data
            If iCtlrs Is Nothing Then
                ' With no collection given, falls back to the controllers of the last InitAndRun
                ' or RunAnalysis.
                If Me.InludedControllers IsNot Nothing Then
                    'ok we got something
                    iCtlrs = Me.InludedControllers
                Else
                    Return
                End If

            End If

            For Each itm As Object In iCtlrs

                ' Items that are not ControllerBase are skipped without notice.
                If TypeOf itm Is CoreFramework.ControllerBase Then
                    Dim pCtrl As CoreFramework.ControllerBase = DirectCast(itm, CoreFramework.ControllerBase)
                    'to run the emulator the class must have a copy of the emulator object if there is no emulator object then create it
                    If pCtrl.Emulator Is Nothing Then
                        pCtrl.Emulator = New Emulator(pCtrl)
                    End If
                    'clear out old subevents
                    pCtrl.ClearSubEvents()

                    ' Dates and option are set before dispatch, so the delegate sees the emulator
                    ' already configured.
                    pCtrl.Emulator.StartDate = Me.StartDate
                    pCtrl.Emulator.EndDate = Me.EndDate
                    pCtrl.Emulator.EmuOption = emuOpt


                    'when running emulator we need it to be seperate thread
                    If pCtrl.Emulator.Status <> EmulatorStatus_e.NeedsInitialized Then

                        ' Controllers whose emulator still needs initializing are skipped. The
                        ' delegate receives the caller's emuOpt, but the direct path below always
                        ' runs continuous emulation.
                        If Me.EmuDelegate IsNot Nothing Then
                            'run controller emulation delegate this allows someone to handle this emualtor seperately. in ui typically
                            Me.EmuDelegate.Invoke(pCtrl, emuOpt)

                        Else
                            'already has an instance of this class so just run the emualtor, emualtor automatically runs data output classes
                            pCtrl.Emulator.EmuOption = EmulationOptions_e.Continuous
                            pCtrl.Emulator.RunEmulator(Nothing, EmulationOptions_e.Continuous, CStr(stDate), CStr(endDate))  'use current end date as default

                        End If
                    End If

                End If
            Next

        Catch ex As Exception
            EcHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Scope depends on the options. Site and controller both set runs only that controller. A site
    ''' with no ControllerBase option runs all of the site's controllers. A SiteOption that is not a
    ''' SiteBase runs every controller in every system site. No site but a controller runs that
    ''' controller alone. Neither set runs nothing and leaves an empty list. Each run builds a fresh
    ''' emulator.
    ''' </summary>
    Public Sub RunAnalysis(ByVal emuOpt As ControllerEmulation.EmulationOptions_e)
        Try
            ' A new list replaces the old one, so a reference taken earlier from
            ' InludedControllers keeps the previous run's controllers.
            Me.m_lInlCtrls = New ArrayList
            Me.NumDays = CInt(Math.Abs(DateDiff(DateInterval.Day, Me.StartDate.Date, Me.EndDate.Date)) + 1)

            If Me.SiteOption IsNot Nothing Then
                'analysis by site
                If TypeOf Me.SiteOption Is CoreFramework.SiteBase Then
                    ' A ControllerOption of Nothing or of any other type falls through to the
                    ' whole-site branch.
                    If TypeOf Me.ControllerOption Is CoreFramework.ControllerBase Then
                        'analysis by Controller
                        Dim pCtrl As CoreFramework.ControllerBase = DirectCast(Me.ControllerOption, CoreFramework.ControllerBase)
                        ' Controllers of type No_Controller are excluded in every branch.
                        If pCtrl.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then
                            'priority or not running analysis by controller for priority controllers simply inidcates that the graph containing the data is
                            'of priority type. This is set in the graph settings tab and saved via IV of 1.0.1.049
                            pCtrl.Emulator = New Emulator(pCtrl)
                            pCtrl.ClearSubEvents()
                            pCtrl.Emulator.StartDate = Me.StartDate
                            pCtrl.Emulator.EndDate = Me.EndDate
                            pCtrl.Emulator.RunEmulator(Nothing, emuOpt, CStr(Me.StartDate), CStr(Me.EndDate))
                            Me.m_lInlCtrls.Add(pCtrl)
                        End If
                    Else
                        Dim pSite As CoreFramework.SiteBase = DirectCast(Me.SiteOption, CoreFramework.SiteBase)
                        For Each pCtrl As CoreFramework.ControllerBase In pSite.SiteControllers

                            If pCtrl.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then
                                'reset controller subevents to make sure we don't double up, everytime we create a emulator
                                pCtrl.ClearSubEvents()
                                pCtrl.Emulator = New Emulator(pCtrl)
                                pCtrl.Emulator.StartDate = Me.StartDate
                                pCtrl.Emulator.EndDate = Me.EndDate
                                pCtrl.Emulator.RunEmulator(Nothing, emuOpt, CStr(Me.StartDate), CStr(Me.EndDate))
                                Me.m_lInlCtrls.Add(pCtrl) 'keep track of each controller instance we processed
                            End If

                        Next
                    End If

                Else
                    'analysis by system
                    For Each pSite As CoreFramework.SiteBase In Me.SystemObject.SystemSites
                        ' Reached when SiteOption is set but is not a SiteBase; SystemObject must
                        ' then be set, or the failure goes to the exception handler.
                        For Each pCtrl As CoreFramework.ControllerBase In pSite.SiteControllers
                            If pCtrl.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then
                                'reset controller subevents to make sure we don't double up, everytime we create a emulator
                                pCtrl.ClearSubEvents()
                                pCtrl.Emulator = New Emulator(pCtrl)
                                pCtrl.Emulator.StartDate = Me.StartDate
                                pCtrl.Emulator.EndDate = Me.EndDate
                                pCtrl.Emulator.RunEmulator(Nothing, emuOpt, CStr(Me.StartDate), CStr(Me.EndDate))
                                Me.m_lInlCtrls.Add(pCtrl) 'keep track of each controller instance we processed
                            End If

                        Next
                    Next

                End If
            Else
                If Me.ControllerOption IsNot Nothing Then 'run controller solo???
                    ' DirectCast throws if ControllerOption is not a ControllerBase, and the
                    ' handler below receives it.
                    Dim pCtrl As CoreFramework.ControllerBase = DirectCast(Me.ControllerOption, CoreFramework.ControllerBase)
                    If pCtrl.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then
                        pCtrl.Emulator = New Emulator(pCtrl)
                        pCtrl.ClearSubEvents()
                        pCtrl.Emulator.StartDate = Me.StartDate
                        pCtrl.Emulator.EndDate = Me.EndDate
                        pCtrl.Emulator.RunEmulator(Nothing, emuOpt, CStr(Me.StartDate), CStr(Me.EndDate))
                        Me.m_lInlCtrls.Add(pCtrl)
                    End If
                End If

            End If
        Catch ex As Exception
            EcHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Set only by the collection overload of InitAndRun.
    ''' </summary>
    Private Property EmuDelegate() As IMMSDelegates.AnalysisOverviewEmulatorDelegate
        Get
            Return Me.eEmVAnalysisOverview
        End Get
        Set(ByVal Value As IMMSDelegates.AnalysisOverviewEmulatorDelegate)
            Me.eEmVAnalysisOverview = Value
        End Set
    End Property

    ''' <summary>
    ''' Ignores sender and re-reads the unit from the currently assigned system.
    ''' </summary>
    Private Sub SystemObject_UnitsChanged(ByVal sender As Object) Handles _system.UnitsChanged

        Try 'need to handle the casting of the sender object, if this fails there will be an exptn thrown

            Me.FlowUnit = Me._system.WaterFlowUnit

        Catch ex As Exception
            EcHandler.HandleException(ex, True)

        End Try


    End Sub

End Class
