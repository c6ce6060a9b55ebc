' Turns clicks on context-menu items into public events that a host form handles. Each click
' handler reads the clicked SMExtendedMenuItem's Tag, which holds a controller, station, location
' group, sub-group or program object. It then raises the matching event with that object's Key or
' with the object itself. Building the menus is left to subscribers: GenerateAccessMenu and
' HandleMenusForSurveyor only raise events, and GenerateAccessMenu does so only once ClientDB is
' set. MeasureMenuItem and DrawMenuItem size and paint owner-drawn items with one label font and
' an icon loaded from embedded resources in the constructor. Option Compare Text makes every =
' string comparison here case-insensitive, including resource-name matching.
Option Compare Text

Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools

Public Class SMControlZoneAccess
    Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkerUtility

#Region " PRIVATE MEMBERS "

    'the menus we wish to manage
    Private mnuMain As New ContextMenu

    ''' <summary>
    ''' Backing field for LinkObjectType, which the constructor sets before anything else.
    ''' </summary>
    Private m_intObjectType As eGraphicsLinkObjectType

    ''' <summary>
    ''' Backing field for ClientDB. While it is Nothing, RunProgram_Click and GenerateAccessMenu do
    ''' nothing, so the host must assign it after construction.
    ''' </summary>
    Private m_oCentral As IFenlazoCentralDatabase

    ''' <summary>
    ''' Backing field for CurrentGraphicObject. GenerateAccessMenu clears this object's ClientKey
    ''' and ClientObjectRef when a subscriber throws SMItemNotFoundException.
    ''' </summary>
    Private m_oSMGraphicObject As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject

    ''' <summary>
    ''' Public keys the host may set from outside; nothing in this class assigns any of them.
    ''' </summary>
    Public m_CurrentControllerKey As String
    Public m_CurrentLocationGroupKey As String
    Public m_CurrentSubGroupKey As String
    Public m_CurrentStationKey As String

    Public m_ctlr As ILinkableControllerObject
    Public m_prog As Object
    ''' <summary>
    ''' Lives only for one RunProgram_Click in semi-autonomous mode: a new dialog is created on each
    ''' click and disposed once its result has been read.
    ''' </summary>
    Private objSemiAutoStart As frmSemiAutoStart

    ''' <summary>
    ''' One shared handler, named after this class, to which most methods here send their
    ''' exceptions; every call passes True as the second argument.
    ''' </summary>
    Private m_UEH As New L337Toolkit.UnexpectedExceptionHandler("SMControlZoneAccess")

    ''' <summary>
    ''' Never placed on a form and used only for its Font. MeasureMenuItem and DrawMenuItem both
    ''' read this same font, so the measured width matches the drawn text.
    ''' </summary>
    Private m_lblCurrentFont As Label = New Label

    'declare the icons
    Private m_icoLocationGroup_16 As Icon
    ''' <summary>
    ''' Filled in the constructor by GetEmbeddedImageResource with eIco. Each icon stays Nothing
    ''' when no manifest resource name ends in the requested name plus ".ico".
    ''' </summary>
    Private m_icoMainProgramGroup_16 As Icon
    Private m_icoSynchPreset_16 As Icon
#End Region

#Region " REGISTERED EVENTS "

    ''' <summary>
    ''' Raised with this utility, not the menu item, so a handler must read whatever it needs from
    ''' this object's state.
    ''' </summary>
    Public Event AccessActiveSystemProgram(ByVal sender As Object)

    ''' <summary>
    ''' Raised by Controllers_Click with the Key of the controller in the item's Tag.
    ''' </summary>
    Public Event AccessControllerConfiguration(ByVal ctlrKey As String)

    ''' <summary>
    ''' Raised by Settings_Click with a one-element Microsoft.VisualBasic.Collection that wraps the
    ''' sub-group object.
    ''' </summary>
    Public Event AdjustProgramSettings(ByVal obj As Object)

    ''' <summary>
    ''' The key argument is CentralObjectKeys.ControllerKey joined to the program's ControllerID,
    ''' and the second argument is the program object itself.
    ''' </summary>
    Public Event GotoFCPScreen(ByVal ctlrKey As String, ByVal prog As Object)

    ''' <summary>
    ''' Raised with this utility only when the central is not semi-autonomous; semi-autonomous
    ''' centrals raise SemiAutoStart instead.
    ''' </summary>
    Public Event RunProgram(ByVal sender As Object)


    ''' <summary>
    ''' The key is a controller's Key or a station's Key, depending on the Tag type that
    ''' ManualStart_Click finds.
    ''' </summary>
    Public Event ManualStart(ByVal ctlrKey As String)

    ''' <summary>
    ''' CommCheck and SetDateTime each carry the Key of the controller held in the clicked item's
    ''' Tag.
    ''' </summary>
    Public Event CommCheck(ByVal ctlrKey As String)

    Public Event SetDateTime(ByVal ctlrKey As String)

    'PRIMARY CONTROLS
    Public Event PauseIrrigation(ByVal ctlrKey As String)
    ''' <summary>
    ''' Raised by both ResumeIrrigation_Click and CancelPauseIrrigation_Click, so subscribers cannot
    ''' tell which item was used.
    ''' </summary>
    Public Event CancelPauseIrrigation(ByVal ctlrKey As String)
    ''' <summary>
    ''' Raised by both StopActiveIrrigationOnly_Click and StopIrrigation_Click with the same
    ''' controller key.
    ''' </summary>
    Public Event StopIrrigation(ByVal ctlrKey As String)

    Public Event SetControllerGlobals(ByVal ctlrKey As String)
    Public Event ControllerGetETRain(ByVal ctlrkey As String)
    ''' <summary>
    ''' Carries the whole controller object. GetControllerFlowTotals_Click and
    ''' ControllerFlowTotals_Click both raise it the same way.
    ''' </summary>
    Public Event ControllerFlowTotals(ByVal ctlr As ILinkableControllerObject)

    Public Event ShowETReports(ByVal ctlr As ILinkableControllerObject)

    Public Event ContSeasonAdjust(ByVal ctrlKey As String)
    Public Event SetOffDays(ByVal ctrlKey As String)
    Public Event CancelOffDays(ByVal ctrlKey As String)
    Public Event ControllerOnOFF(ByVal ctrlKey As String)
    Public Event ControllerRainOff(ByVal ctlrKey As String)
    ''' <summary>
    ''' Passes the controller object, not its key; ControllerSynch_Click can pass Nothing when the
    ''' item has no Tag.
    ''' </summary>
    Public Event ControllerSynch(ByVal ctlr As ILinkableControllerObject)

    'location group
    Public Event LGSetDateTime(ByVal lgKey As String)

    ''' <summary>
    ''' The LG events carry the location group's Key; only LGSynch passes the group object itself.
    ''' </summary>
    Public Event LGSeasonAdjust(ByVal lgKey As String)

    Public Event LGCommCheck(ByVal lgKey As String)

    Public Event LGSetSiteOffDays(ByVal lgKey As String)
    Public Event LGCancelSiteOffDays(ByVal lgKey As String)
    Public Event LGStopIrrigation(ByVal lgKey As String)
    Public Event LGSetSiteOnOff(ByVal lgKey As String)
    ''' <summary>
    ''' Raised by LGSetSiteRainOff_Click.
    ''' </summary>
    Public Event LGSetRainOffDays(ByVal lgKey As String)
    Public Event LGSynch(ByVal lg As Fenlazo.Surveyor.SurveyorGraphics.Tools.ILinkableLocationGroupObject)

    ''' <summary>
    ''' Raised by AdjustFCPs_Click with the controller key.
    ''' </summary>
    Public Event AdjustPrograms(ByVal ctrlKey As String)
    Public Event SkipDays(ByVal ctrlKey As String)

    ''' <summary>
    ''' Raised by RetrievePrograms_Click only after the Tag has been checked and cast to a
    ''' non-Nothing controller.
    ''' </summary>
    Public Event RetrievePrograms(ByVal ctlr As Object)
    ''' <summary>
    ''' Raised only after the semi-autonomous dialog closes with a program chosen; the key comes
    ''' from the dialog's CurrentController.
    ''' </summary>
    Public Event SemiAutoStart(ByVal ctlrKey As String, ByVal prog As Object)
    'sends message for central control to start stations in runlist
    Public Event StartSelectedStations()

    'retrieve controller programs and assign to mgrp and fcp

    Public Event PopulateMGRPAndProgramMenuEvent(ByVal sender As Object, ByRef mnuItemProgramsIn As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedMenuItem, ByVal ctlr As ILinkableControllerObject)
    ''' <summary>
    ''' The ByRef parameters let a handler replace the tables or the menu item, and the replacements
    ''' flow back through HandleMenusForSurveyor to its caller.
    ''' </summary>
    Public Event HandleMenusForSurveyorEvent(ByVal sender As Object, ByRef colUnlinkedPGMs As Hashtable, ByRef colLinkedPGMs As Hashtable, ByRef pgmsByMGRP As Hashtable, ByRef mnuItemProgramsIn As SMExtendedMenuItem)

    'generating the menuitems for access
    Public Event GenerateAccesMenus(ByVal sender As Object)
#End Region

#Region " CONSTRUCTOR AND DESTRUCTOR "

    ''' <summary>
    ''' Stores the link type and graphic object first, then loads the three icons. ClientDB is not
    ''' set here, so the caller must set it before menu generation or program runs take effect. oent
    ''' is ByRef but is only stored.
    ''' </summary>
    Public Sub New(ByRef oent As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject, ByVal LOT As eGraphicsLinkObjectType)
        Me.LinkObjectType = LOT
        Me.CurrentGraphicObject = oent
        'retrieve icon resources
        m_icoLocationGroup_16 = Me.GetEmbeddedImageResource("manggroup_16", eResourceType.eIco)
        m_icoMainProgramGroup_16 = Me.GetEmbeddedImageResource("LoadedPresetFCP16x16", eResourceType.eIco)
        m_icoSynchPreset_16 = Me.GetEmbeddedImageResource("fcprogram_16", eResourceType.eIco)
    End Sub

    Public Property CurrentGraphicObject() As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject
        Get
            Return m_oSMGraphicObject
        End Get
        Set(ByVal Value As Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects.SMGraphicObject)
            m_oSMGraphicObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Implements a member of IClientDBLinkerUtility, an interface this class can only reach
    ''' through ILinkerUtility.
    ''' </summary>
    Public Property ClientDB() As IFenlazoCentralDatabase Implements IClientDBLinkerUtility.ClientDB
        Get
            Return m_oCentral
        End Get
        Set(ByVal Value As IFenlazoCentralDatabase)
            m_oCentral = Value
        End Set
    End Property

    Public Property LinkObjectType() As eGraphicsLinkObjectType Implements IClientDBLinkerUtility.LinkObjectType
        Get
            Return m_intObjectType
        End Get
        Set(ByVal Value As eGraphicsLinkObjectType)
            m_intObjectType = Value
        End Set
    End Property

#End Region

#Region " MENU HANDLING "

    ''' <summary>
    ''' The setter swaps in a whole new ContextMenu; nothing here disposes the previous menu or
    ''' copies its items.
    ''' </summary>
    Public Property Menu() As System.Windows.Forms.ContextMenu Implements ILinkerUtility.Menu
        Get
            Return mnuMain
        End Get
        Set(ByVal Value As System.Windows.Forms.ContextMenu)
            mnuMain = Value
        End Set
    End Property

#Region " CONTROLLER HANDLING "
    ''' <summary>
    ''' Checks sender, Tag and the cast result for Nothing before raising StopIrrigation. A Tag of
    ''' another type makes CType throw InvalidCastException, which goes to m_UEH.
    ''' </summary>
    Public Sub StopActiveIrrigationOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Try
                Dim ctlr As ILinkableControllerObject
                Dim tmr As SMExtendedMenuItem


                If Not sender Is Nothing Then
                    tmr = CType(sender, SMExtendedMenuItem)
                    If Not tmr.Tag Is Nothing Then
                        ctlr = CType(tmr.Tag, ILinkableControllerObject)

                        If Not ctlr Is Nothing Then
                            RaiseEvent StopIrrigation(ctlr.Key)
                        End If
                    End If
                End If
            Catch ex As Exception
                Me.m_UEH.HandleException(ex, True)
            End Try
        Catch ex As Exception
            Me.m_UEH.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Follows the same guarded pattern as StopActiveIrrigationOnly_Click, but raises
    ''' CancelPauseIrrigation with the controller key.
    ''' </summary>
    Public Sub ResumeIrrigation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Try
                Dim ctlr As ILinkableControllerObject
                Dim tmr As SMExtendedMenuItem


                If Not sender Is Nothing Then
                    tmr = CType(sender, SMExtendedMenuItem)
                    If Not tmr.Tag Is Nothing Then
                        ctlr = CType(tmr.Tag, ILinkableControllerObject)

                        If Not ctlr Is Nothing Then
                            RaiseEvent CancelPauseIrrigation(ctlr.Key)
                        End If
                    End If
                End If
            Catch ex As Exception
                Me.m_UEH.HandleException(ex, True)
            End Try
        Catch ex As Exception
            Me.m_UEH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' A guarded version of PauseIrrigation_Click: a Nothing Tag raises nothing instead of
    ''' throwing.
    ''' </summary>
    Public Sub SuspendIrrigation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim tmr As SMExtendedMenuItem


            If Not sender Is Nothing Then
                tmr = CType(sender, SMExtendedMenuItem)
                If Not tmr.Tag Is Nothing Then
                    ctlr = CType(tmr.Tag, ILinkableControllerObject)
                    If Not ctlr Is Nothing Then
                        RaiseEvent PauseIrrigation(ctlr.Key)
                    End If

                End If
            End If
        Catch ex As Exception
            Me.m_UEH.HandleException(ex, True)
        End Try
    End Sub


    ''' <summary>
    ''' Passes the controller object rather than its key, and only when the Tag is set and is a
    ''' controller.
    ''' </summary>
    Public Sub RetrievePrograms_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim sgmg As SMExtendedMenuItem


            If Not sender Is Nothing Then
                sgmg = CType(sender, SMExtendedMenuItem)
                If Not sgmg.Tag Is Nothing Then
                    ctlr = CType(sgmg.Tag, ILinkableControllerObject)

                    If Not ctlr Is Nothing Then
                        RaiseEvent RetrievePrograms(ctlr)
                    End If
                End If
            End If
        Catch ex As Exception
            Me.m_UEH.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Uses TypeOf tests instead of a bare cast, so a Tag of any other type raises nothing and
    ''' throws nothing. The controller test runs first, so an object implementing both interfaces is
    ''' treated as a controller.
    ''' </summary>
    Public Sub ManualStart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim sgmg As SMExtendedMenuItem
            If Not sender Is Nothing Then
                sgmg = CType(sender, SMExtendedMenuItem)
                If Not sgmg.Tag Is Nothing Then
                    If TypeOf sgmg.Tag Is ILinkableControllerObject Then
                        RaiseEvent ManualStart(CType(sgmg.Tag, ILinkableControllerObject).Key)
                    ElseIf TypeOf sgmg.Tag Is ILinkableStationObject Then
                        RaiseEvent ManualStart(CType(sgmg.Tag, ILinkableStationObject).Key)
                    End If
                End If
            End If
        Catch ex As Exception
            m_UEH.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' The sender is not used; the event fires for any click, and it is up to the subscriber to
    ''' know which stations are selected.
    ''' </summary>
    Public Sub StartSelectedStations_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RaiseEvent StartSelectedStations()
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' With ClientDB unset, nothing happens. A semi-autonomous central opens a modal program
    ''' chooser and raises SemiAutoStart if a program was picked. Any other central type raises
    ''' RunProgram with this utility.
    ''' </summary>
    Public Sub RunProgram_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim smi As SMExtendedMenuItem

            'need central control type before moving on
            If Not Me.ClientDB Is Nothing Then
                ' The central type picks the path, so the same menu item behaves differently
                ' depending on the database assigned to ClientDB.
                If Me.ClientDB.CentralType = eFenlazoCentralTypes.eSemiAutonomous Then
                    'show semi-auto start dialog box

                    objSemiAutoStart = New frmSemiAutoStart
                    ' The item's Tag becomes the dialog's current controller, and the dialog's
                    ' CurrentController.Key later supplies the event key.
                    smi = CType(sender, SMExtendedMenuItem)
                    objSemiAutoStart.CurrentController = smi.Tag
                    objSemiAutoStart.ClientDB = Me.ClientDB
                    objSemiAutoStart.StartPosition = FormStartPosition.CenterScreen
                    ' ShowDialog blocks until the user closes the form, so CurrentProgram holds
                    ' the user's final choice when it is read just below. It is Nothing if the
                    ' form was closed without starting.
                    objSemiAutoStart.ShowDialog()
                    If Not objSemiAutoStart Is Nothing AndAlso Not objSemiAutoStart.CurrentProgram Is Nothing Then
                        'gmlg station will be tested for being within the Semi-Auto runlist in Public Sub SemiAutoStart in frmSMControlZone
                        RaiseEvent SemiAutoStart(objSemiAutoStart.CurrentController.Key, objSemiAutoStart.CurrentProgram)
                    Else
                        'user exit before starting
                    End If
                    ' Disposed only after CurrentController and CurrentProgram have been read, and
                    ' in both the start and the exit branch.
                    objSemiAutoStart.Dispose()
                Else
                    ' Passes this utility, not the menu item, so the subscriber has to find out
                    ' what to run by other means.
                    RaiseEvent RunProgram(Me)
                End If
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the guarded handlers above, the Tag is not checked here. A Nothing Tag makes ctlr.Key
    ''' throw NullReferenceException, which ends up in m_UEH instead of raising SkipDays; most
    ''' handlers below share this behaviour.
    ''' </summary>
    Public Sub SkipDays_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent SkipDays(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises AdjustPrograms with the controller key from the Tag.
    ''' </summary>
    Public Sub AdjustFCPs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent AdjustPrograms(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' oprog is typed Object, so oprog.ControllerID is resolved at run time. A Tag without that
    ''' member throws and is reported through m_UEH. For example, a ControllerID of 12 gives
    ''' CentralObjectKeys.ControllerKey &amp; "12" as the key.
    ''' </summary>
    Public Sub ControllerFCP_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim mnu As SMExtendedMenuItem
            Dim oprog As Object

            If Not sender Is Nothing Then
                mnu = CType(sender, SMExtendedMenuItem)
                If Not mnu.Tag Is Nothing Then
                    oprog = mnu.Tag
                    RaiseEvent GotoFCPScreen(CentralObjectKeys.ControllerKey & oprog.ControllerID, oprog)
                End If
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Casts the Tag to a controller and raises SetDateTime with its Key.
    ''' </summary>
    Public Sub SetDateTime_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem
            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent SetDateTime(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Casts the Tag to a controller and raises CommCheck with its Key.
    ''' </summary>
    Public Sub CommCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent CommCheck(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises the same PauseIrrigation event as SuspendIrrigation_Click, but throws and reports
    ''' when the Tag is Nothing instead of silently doing nothing.
    ''' </summary>
    Public Sub PauseIrrigation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent PauseIrrigation(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises the same event as ResumeIrrigation_Click, without the Tag guard.
    ''' </summary>
    Public Sub CancelPauseIrrigation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent CancelPauseIrrigation(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises the same event as StopActiveIrrigationOnly_Click, without the Tag guard.
    ''' </summary>
    Public Sub StopIrrigation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent StopIrrigation(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises ContSeasonAdjust with the controller key from the Tag.
    ''' </summary>
    Public Sub ContSeasonAdjust_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent ContSeasonAdjust(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises ControllerOnOFF with the controller key; whether the controller is turned on or off
    ''' is decided by the subscriber.
    ''' </summary>
    Public Sub SetControllerOnOff_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent ControllerOnOFF(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' No member of ctlr is touched, so a Nothing Tag raises ShowETReports with Nothing instead of
    ''' throwing, and subscribers must allow for that.
    ''' </summary>
    Public Sub ShowETReports_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent ShowETReports(ctlr)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as ControllerFlowTotals_Click and raises the same event with the same
    ''' argument; a Nothing Tag reaches subscribers as Nothing.
    ''' </summary>
    Public Sub GetControllerFlowTotals_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent ControllerFlowTotals(ctlr)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the controller object; as with ShowETReports_Click, a Nothing Tag reaches subscribers
    ''' as Nothing instead of raising an error.
    ''' </summary>
    Public Sub ControllerSynch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent ControllerSynch(ctlr)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as GetControllerFlowTotals_Click; either one can be wired to a menu item.
    ''' </summary>
    Public Sub ControllerFlowTotals_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent ControllerFlowTotals(ctlr)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Casts the Tag to a location group and passes the object. A Nothing Tag raises
    ''' LGSynch(Nothing), while a Tag of another type throws InvalidCastException into m_UEH.
    ''' </summary>
    Public Sub LocationGroupSynch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim lg As ILinkableLocationGroupObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                lg = CType(smi.Tag, ILinkableLocationGroupObject)
                RaiseEvent LGSynch(lg)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub


    ''' <summary>
    ''' Raises ControllerGetETRain with the controller key.
    ''' </summary>
    Public Sub GetControllerETRain_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent ControllerGetETRain(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises SetControllerGlobals with the controller key.
    ''' </summary>
    Public Sub SetControllerGlobals_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent SetControllerGlobals(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises SetOffDays with the controller key; CancelOffDays_Click below raises its opposite.
    ''' </summary>
    Public Sub SetOffDays_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent SetOffDays(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub
    ''' <summary>
    ''' Raises CancelOffDays with the controller key from the Tag.
    ''' </summary>
    Public Sub CancelOffDays_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent CancelOffDays(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub
    ''' <summary>
    ''' Opens controller configuration by raising AccessControllerConfiguration with the controller
    ''' key.
    ''' </summary>
    Public Sub Controllers_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim ctlr As ILinkableControllerObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                ctlr = CType(smi.Tag, ILinkableControllerObject)
                RaiseEvent AccessControllerConfiguration(ctlr.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

#End Region

#Region " SYSTEM PROGRAM HANDLING "

    ''' <summary>
    ''' Only checks the sender for Nothing; its Tag is ignored, and the event carries this utility.
    ''' </summary>
    Public Sub SystemProgram_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not sender Is Nothing Then
                RaiseEvent AccessActiveSystemProgram(Me)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

#End Region

#Region " LOCATION GROUP HANDLING "

    Public Sub LocationGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not sender Is Nothing Then
            If (Len(m_CurrentLocationGroupKey) > 0) Then

            End If
        End If
    End Sub


    ''' <summary>
    ''' Has no Try, so a sender that is not an SMExtendedMenuItem throws to the caller, as do
    ''' exceptions from subscribers. Only a sub-group Tag raises the event, and it arrives wrapped
    ''' in a one-based Collection holding a single item.
    ''' </summary>
    Public Sub Settings_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not sender Is Nothing Then
            Dim smi As SMExtendedMenuItem
            Dim oCol As Microsoft.VisualBasic.Collection
            smi = CType(sender, SMExtendedMenuItem)


            If TypeOf smi.Tag Is ILinkableSubGroupObject Then
                oCol = New Microsoft.VisualBasic.Collection
                oCol.Add(smi.Tag)

                RaiseEvent AdjustProgramSettings(oCol)
            End If
        End If
    End Sub

    Public Sub SubGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sz As String
        Dim smi As SMExtendedMenuItem
        If Not sender Is Nothing Then
            smi = CType(sender, SMExtendedMenuItem)
            If TypeOf smi.Tag Is ILinkableSubGroupObject Then
                sz = CType(smi.Tag, ILinkableSubGroupObject).Key
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each LG handler casts the Tag to ILinkableLocationGroupObject and raises an event with the
    ''' group's Key. A Nothing Tag throws on .Key and is reported through m_UEH.
    ''' </summary>
    Public Sub LGSetDateTime_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim igs As ILinkableLocationGroupObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                igs = CType(smi.Tag, ILinkableLocationGroupObject)
                'raise LGSetDateTime event
                RaiseEvent LGSetDateTime(igs.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    Public Sub LGSeasonAdjust_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim igs As ILinkableLocationGroupObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                igs = CType(smi.Tag, ILinkableLocationGroupObject)
                'raise LGSeasonAdjust event
                RaiseEvent LGSeasonAdjust(igs.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises LGCommCheck with the group key, the group-level counterpart of CommCheck_Click.
    ''' </summary>
    Public Sub LGCommCheck_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim igs As ILinkableLocationGroupObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                igs = CType(smi.Tag, ILinkableLocationGroupObject)
                'raise LGCommCheck event
                RaiseEvent LGCommCheck(igs.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises LGSetSiteOnOff with the group key.
    ''' </summary>
    Public Sub LGSetSiteOnOff_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim igs As ILinkableLocationGroupObject
            Dim smi As SMExtendedMenuItem


            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                igs = CType(smi.Tag, ILinkableLocationGroupObject)
                RaiseEvent LGSetSiteOnOff(igs.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises LGSetSiteOffDays with the group key; LGCancelSiteOffDays_Click raises its opposite.
    ''' </summary>
    Public Sub LGSetSiteOffDays_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim igs As ILinkableLocationGroupObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                igs = CType(smi.Tag, ILinkableLocationGroupObject)
                RaiseEvent LGSetSiteOffDays(igs.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub
    ''' <summary>
    ''' The handler says RainOff while the event says RainOffDays; the item wired here raises
    ''' LGSetRainOffDays.
    ''' </summary>
    Public Sub LGSetSiteRainOff_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim igs As ILinkableLocationGroupObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                igs = CType(smi.Tag, ILinkableLocationGroupObject)
                RaiseEvent LGSetRainOffDays(igs.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub
    ''' <summary>
    ''' Raises LGCancelSiteOffDays with the group key.
    ''' </summary>
    Public Sub LGCancelSiteOffDays_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim igs As ILinkableLocationGroupObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                igs = CType(smi.Tag, ILinkableLocationGroupObject)
                RaiseEvent LGCancelSiteOffDays(igs.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    ''' Raises LGStopIrrigation with the group key, the group-level counterpart of
    ''' StopIrrigation_Click.
    ''' </summary>
    Public Sub LGStopIrrigation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim igs As ILinkableLocationGroupObject
            Dim smi As SMExtendedMenuItem

            If Not sender Is Nothing Then
                smi = CType(sender, SMExtendedMenuItem)
                igs = CType(smi.Tag, ILinkableLocationGroupObject)
                RaiseEvent LGStopIrrigation(igs.Key)
            End If
        Catch exUnexpected As Exception
            Me.m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

#End Region


#End Region
    ''' <summary>
    ''' Scans the executing assembly's manifest resource names and loads the first one whose last
    ''' two dot-separated parts equal imageName plus ".bmp" for eImage, or plus ".ico" for any other
    ''' resType. Bitmaps get magenta made transparent. If nothing matches or an error occurs, an
    ''' image request gets a blank 32x32 Bitmap and an icon request gets Nothing.
    ''' </summary>
    Public Function GetEmbeddedImageResource(ByVal imageName As String, ByVal resType As eResourceType) As Object
        Try
            Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            'get the assembly
            Dim strAssemblyName As String = objAssembly.GetName.Name.ToString()
            Dim aryResources() As String = objAssembly.GetManifestResourceNames()
            Dim intIndex As Integer
            Dim aryTemp() As String
            Dim objImage As Bitmap
            Dim objICon As Icon


            ' Resources are checked in the order GetManifestResourceNames returns them, and the
            ' loop returns on the first match, so a second resource with the same file name is
            ' never reached.
            For intIndex = 0 To aryResources.GetUpperBound(0)
                ' For example, a resource named "A.B.manggroup_16.ico" splits into A, B,
                ' manggroup_16 and ico, and its last two parts join to "manggroup_16.ico". A name
                ' with no dot yields one part, so the index below becomes -1 and throws, which
                ' ends the scan through the Catch.
                aryTemp = Split(aryResources(intIndex), ".")
                If resType = eResourceType.eImage Then
                    'the last two strings will be the file name
                    If aryTemp(aryTemp.GetUpperBound(0) - 1) & "." & aryTemp(aryTemp.GetUpperBound(0)) = imageName & ".bmp" Then
                        Dim objResStream As Stream = objAssembly.GetManifestResourceStream(aryResources(intIndex))
                        objImage = New Bitmap(objResStream)
                        If Not objImage Is Nothing Then
                            ' Magenta acts as the key colour: every magenta pixel becomes
                            ' transparent in the returned bitmap.
                            objImage.MakeTransparent(Color.Magenta)
                            Return objImage
                        End If
                    End If
                Else
                    'the last two strings will be the file name
                    If aryTemp(aryTemp.GetUpperBound(0) - 1) & "." & aryTemp(aryTemp.GetUpperBound(0)) = imageName & ".ico" Then
                        Dim objResStream As Stream = objAssembly.GetManifestResourceStream(aryResources(intIndex))
                        ' Only the icon-path call in the constructor uses this branch.
                        objICon = New Icon(objResStream)
                        If Not objICon Is Nothing Then
                            Return objICon

                        End If
                    End If
                End If
            Next
            'if it gets here, the object hasn;t been retrieved
            If resType = eResourceType.eImage Then Return New Bitmap(32, 32)
            Return Nothing
        Catch exUnexpected As Exception
            ' Errors are reported first; the code after this picks the fallback value by resType.
            m_UEH.HandleException(exUnexpected, True)
            ' Both failure paths return a blank 32x32 Bitmap when an image was requested,
            ' and Nothing when an icon was requested.
            If resType = eResourceType.eImage Then Return New Bitmap(32, 32)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    '''   <para>Measures the size for a menu item. Use the EditMenuItem object for the accurate text width of each menu item.</para>
    '''   <example> 
    '''     <code>MenuItem.MeasureMenuItem([Menu item to measure], e)</code>
    '''   </example>
    ''' </summary>
    Public Sub MeasureMenuItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        Try
            If TypeOf sender Is MenuItem Then
                Dim currentItem As MenuItem = CType(sender, MenuItem)
                ' Measures the text with the same label font that DrawMenuItem draws with, so both
                ' agree on the text size. Senders that are not MenuItems leave the item's sizes
                ' unchanged.
                Dim fontText As Drawing.SizeF = e.Graphics.MeasureString(currentItem.Text, m_lblCurrentFont.Font)

                'include an extra 4 px in the height and 30 in the width to accomodate the
                'offset of the shape from the edge of the menuitem.
                e.ItemHeight = CInt(fontText.Height + 4)
                ' CInt rounds to the nearest whole number. For example, text measuring 80.4 by
                ' 13.2 gives an item 110 wide and 17 high.
                e.ItemWidth = CInt(fontText.Width + 30)

            End If
        Catch exUnexpected As System.Exception
            m_UEH.HandleException(exUnexpected, True)
        End Try

    End Sub

    ''' <summary>
    '''   <para>Custom draw for the menu items. Use the EditMenuItem object for the accurate text width of each menu item.</para>
    '''   <example> 
    '''     <code>MenuItem.DrawMenuItem([Menu item to draw], e)</code>
    '''   </example>
    ''' </summary>
    Public Sub DrawMenuItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Paints one owner-drawn item. The item rectangle is inset by 2 px, selected items get a
        ' light steel blue fill with the system highlight text brush, and others get a white fill
        ' with the fore colour. The location-group icon is drawn on every item whatever its Tag,
        ' and the text goes at X+28, inside the 30 px that MeasureMenuItem adds.
        Dim objBrushText As Brush
        Dim objBrushBackColor, objBrushHolder As SolidBrush
        Dim g As Graphics
        Dim smi As SMExtendedMenuItem
        Dim objRect As Rectangle

        Try
            g = e.Graphics
            smi = CType(sender, SMExtendedMenuItem)
            ' Insets 2 px on each side, so bounds of (0, 20, 120, 18) give an inner rectangle of
            ' (2, 22, 116, 14).
            objRect = New Rectangle(e.Bounds.Location.X + 2, e.Bounds.Y + 2, e.Bounds.Width - 4, e.Bounds.Height - 4)

            objBrushHolder = Nothing
            objBrushBackColor = Nothing

            'make sure brush types match
            If objBrushHolder Is Nothing Then
                objBrushHolder = New SolidBrush(e.ForeColor)
            ElseIf Not objBrushHolder.Color.Equals(e.ForeColor) Then
                objBrushHolder.Dispose()
                objBrushHolder = New SolidBrush(e.ForeColor)
            End If


            ' State is a flag set that can also include flags such as Focus, so Selected is tested
            ' with a bitwise And instead of an equality.
            If ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
                objBrushText = SystemBrushes.HighlightText
                objBrushBackColor = New SolidBrush(Color.LightSteelBlue)
            Else
                objBrushBackColor = New SolidBrush(Color.White)
                objBrushText = objBrushHolder
            End If

            'draw backgorund
            e.DrawBackground()

            'fill the inner rectangle (the menuitem rect)
            e.Graphics.FillRectangle(objBrushBackColor, objRect)

            ' The icon goes 5 px in from the inner rectangle's left edge at a fixed 16x16 size; if
            ' the icon did not load, it is skipped and only the text is drawn.
            If Not m_icoLocationGroup_16 Is Nothing Then
                'draw image
                g.DrawIcon(m_icoLocationGroup_16, New Rectangle(objRect.X + 5, objRect.Y - 1, 16, 16))
            End If


            'draw the strings
            e.Graphics.DrawString(smi.Text, m_lblCurrentFont.Font, objBrushText, e.Bounds.X + 28, e.Bounds.Y + 2)
            ' Draw the item's focus rectangle.
            e.DrawFocusRectangle()
            ' objBrushText is not disposed directly: it is either the system-owned HighlightText
            ' brush or the same object as objBrushHolder, which is disposed here.
            objBrushBackColor.Dispose()
            objBrushHolder.Dispose()

        Catch exUnexpected As System.Exception
            m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    Public Sub PopulateMGRPAndProgramMenuItems(ByRef mnuItemProgramsIn As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedMenuItem, ByVal ctlr As ILinkableControllerObject)
        Try
        Catch exUnexpected As System.Exception
            m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub


    ''' <summary>
    ''' Forwards all four ByRef arguments through HandleMenusForSurveyorEvent, so anything a
    ''' subscriber assigns reaches the caller's variables. With no subscriber, the arguments come
    ''' back unchanged.
    ''' </summary>
    Public Sub HandleMenusForSurveyor(ByRef colUnlinkedPGMs As Hashtable, ByRef colLinkedPGMs As Hashtable, ByRef pgmsByMGRP As Hashtable, ByRef mnuItemProgramsIn As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedMenuItem)
        Try

            RaiseEvent HandleMenusForSurveyorEvent(Me, colUnlinkedPGMs, colLinkedPGMs, pgmsByMGRP, mnuItemProgramsIn)
        Catch exUnexpected As Exception
            m_UEH.HandleException(exUnexpected, True)
        End Try
    End Sub

    ''' <summary>
    '''   <para>Generates a new menu for each zone. Due to much dynamic menu generation, one menu is
    '''         created for each station, location group, controller, or central. This dynamic menu
    '''         makes sure that we always expose all the menu items that are needed to service its
    '''         intended graphic object, and works with the current reference engine.</para>
    ''' </summary>
    Public Sub GenerateAccessMenu()
        ' Does nothing until ClientDB is set. RaiseEvent calls the subscribers synchronously, so
        ' their exceptions arrive in the Catch below.
        Try
            If Not ClientDB Is Nothing Then
                RaiseEvent GenerateAccesMenus(Me)
            End If
        Catch exUnexpected As Exception
            ' SMItemNotFoundException from a subscriber is not reported. Instead, the graphic
            ' object's link is cleared by emptying its ClientKey and ClientObjectRef, and every
            ' other exception goes to m_UEH.
            If TypeOf exUnexpected Is Fenlazo.Surveyor.SurveyorGraphics.Tools.SMItemNotFoundException Then
                Me.CurrentGraphicObject.ClientKey = ""
                Me.CurrentGraphicObject.ClientObjectRef = Nothing
            Else
                m_UEH.HandleException(exUnexpected, True)

            End If
        End Try

    End Sub

End Class
