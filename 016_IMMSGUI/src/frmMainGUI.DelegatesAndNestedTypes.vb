' Holds the part of the main form that wires the synchronize, alarm-refresh and emulator-finished
' events to their actions, together with the nested types and delegates the form uses.
' Synchronizing first selects the system node in the left tree, then builds a Synchro command
' aimed at _Priam and passes both to GUICommCommands. EmulationWorker is a BackgroundWorker that
' carries the controller being emulated. OpenDBParams bundles a connection, paths and a
' DBLoadOrSaveCallType for database load or save calls. The delegate types match the signatures of
' form methods, so those methods can be marshalled onto the UI thread.
Option Explicit On

Imports GenericCommManager.mdlDeclarations
Imports SplashLib

Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form
    Implements ValviRex.mdlDeclarations.ITimerOwner, _
                GenericCommManager.mdlDeclarations.IMainForm

#Region " Member Variables "

#End Region 'Member Variables 

#Region " Handlers "

    Private Sub SynchronizeSystem(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSynchronize.Click
        Try
            ' Does nothing when no system object is loaded, so the command never runs with a null
            ' ObjectRef.
            If Me._Priam IsNot Nothing Then
                ' This must come before the call below, because HandleSystemCommand receives the
                ' tree's SelectedNode, which this call makes the system node.
                Me.ltvLeftTree.GetAndSelectSystemNode()
                Dim cr As New IMSCore.CoreFramework.IMMSCommand(IMSCore.IMMSEnums.IMMSCommandType_e.Synchro_e, IMSCore.IMMSEnums.IMMSMenuCommand_e.Synchronize_e, GenericCommManager.I18n.GetString("FRMA_SYNCHRO_285"))
                cr.ObjectRef = Me._Priam
                ' The selected node is cast to CommanderTreenode, so the system node must be of
                ' that type, or the cast throws and the handler below reports it.
                GUICommCommands.HandleSystemCommand(cr, CType(Me.ltvLeftTree.tvwMain.SelectedNode, IMSCore.CoreFramework.CommanderTreenode), Me._Priam, Nothing, 0, False)
            End If
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    Private Sub RefreshAfterClearingAlarms(ByVal sender As Object) Handles _almForm.RefreshHomeScreen
        Try
            Me.scrHome.RefreshAfterClearAlarms()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Runs when ActiveController raises EmulatorRan. Any exception from HandleEmulationCompletion
    ''' is silently discarded here, unlike the other handlers, which report theirs.
    ''' </summary>
    Private Sub ProcessController(ByVal sender As Object) Handles ActiveController.EmulatorRan
        Try
            HandleEmulationCompletion(Me.ActiveController)
        Catch ex As Exception

        End Try
    End Sub
#End Region 'Handlers


#Region "REGION 13 background worker"
    'Custom background worker that keeps a reference to the controller
    'that we are emulating.
    Private Class EmulationWorker : Inherits System.ComponentModel.BackgroundWorker
        ''' <summary>
        ''' Declared WithEvents so that the worker can handle events raised by the controller it
        ''' holds.
        ''' </summary>
        Private WithEvents WorkerController As IMSCore.CoreFramework.ControllerBase

        ''' <summary>
        ''' Only calls the base implementation, which raises DoWork, so the actual work comes from
        ''' whatever DoWork handlers are attached.
        ''' </summary>
        Protected Overrides Sub OnDoWork(ByVal e As System.ComponentModel.DoWorkEventArgs)
            MyBase.OnDoWork(e)

        End Sub

        Public Property Controller() As IMSCore.CoreFramework.ControllerBase
            Get
                Return Me.WorkerController
            End Get
            Set(ByVal Value As IMSCore.CoreFramework.ControllerBase)
                Me.WorkerController = Value
            End Set
        End Property

        ''' <summary>
        ''' The controller is fixed at construction; the Controller property can replace it later.
        ''' </summary>
        Public Sub New(ByVal ctlr As IMSCore.CoreFramework.ControllerBase)
            MyBase.New()
            Me.WorkerController = ctlr
        End Sub

    End Class 'EmulationWorker

#End Region 'REGION 13 background worker

#Region " OpenDB "

    ''' <summary>
    ''' Carries every input a database open or save needs in one object, so it can be passed as a
    ''' single argument, for example to a worker or an invoked delegate.
    ''' </summary>
    Public Class OpenDBParams
        Public Property Connection As IDbConnection
        Public Property FilePathToOpen As String
        Public Property FilePathToSave As String
        Public Property CallType As DBLoadOrSaveCallType

    End Class

#End Region

#Region " Delegates "
    'These delegates will be used to make this form thread-safe.

    Private Delegate Sub SetControlsEnabledCallback(ByVal blnVal As Boolean)
    Private Delegate Sub SetCursorCallback(ByVal cr As System.Windows.Forms.Cursor)
    Private Delegate Sub RefreshCallback()
    Private Delegate Sub SetEmulationPanelCallback(ByVal blnenabled As Boolean)
    Private Delegate Sub SetPanelsEnabledCallback(ByVal blnEnabled As Boolean)
    Private Delegate Sub UpdateAlertsCallback()
    Private Delegate Sub CheckBackCallback(ByVal doBackCheck As Boolean)
    Private Delegate Function ValidateCallback() As Boolean
    Private Delegate Sub ClearDisplayCallback()
    ''' <summary>
    ''' dbName is ByRef, so a method invoked through this delegate can change the caller's database
    ''' name string.
    ''' </summary>
    Private Delegate Function DatabaseOpenDelegate(ByRef dbName As String) As Boolean
    Private Delegate Sub ReloadCallback()
    Private Delegate Sub ToolBarButtonCallback(ByVal ToolButton As IMMSGUIEnumerations.GUIMainToolBar_gui)
    Private Delegate Sub ControllerSelectHandler(ByVal nd As IMSCore.CoreFramework.CommanderTreenode)
    Private Delegate Sub RefreshViewHandler()

#End Region 'Delegates

#Region " Enums "

    ''' <summary>
    ''' The load and open members take the implicit values 0 through 8, and the save members start
    ''' at an explicit 20, so values 9 to 19 are unused and comparisons such as "at least 20"
    ''' separate saves from opens.
    ''' </summary>
    Public Enum DBLoadOrSaveCallType
        LoadActiveDatabase_e
        LoadDefaultDatabase_e
        OpenAccessDatabase_e
        OpenDBFromXML_e
        OpenFromDatabase_e
        OpenFromSQLDatabasePath_e
        OpenMDB_e
        OpenSQLDatabase_e
        OpenSQLDB_e
        SaveAsSQLDB_e = 20
        SaveBeforeOpen_e = 21
        SaveDatabase_e = 22
        SaveMDB_e = 23
        SaveSQLDBBeforeOPen_e = 24
    End Enum
    ''' <summary>
    ''' OpenedNone is 0, the default for an unassigned field of this type.
    ''' </summary>
    Friend Enum DBOpenType
        OpenedNone
        OpenedAccess
        OpenedSQL
    End Enum

#End Region 'Enums

#Region " More Delegates "

    Public Delegate Sub DisplayfrmProgramSelEventHandler(ByVal c As IMSCore.CoreFramework.ControllerBase, ByVal idx As Integer)
    Private Delegate Sub CloseWindowCallback()
    Public Delegate Sub ETModeChangedEventHandler(ByVal prog As IMSCore.CoreFramework.ProgramBase, ByVal sender As Object)
    Private Delegate Sub LoadSettingsDelegate()
    Private Delegate Sub StopEmulationCallback()
    Private Delegate Sub AdvanceProgressCallback(ByVal inc As Integer)
    Public Delegate Sub HandleEmuCompletionDelegate(ByVal ctlr As IMSCore.CoreFramework.ControllerBase)
    Public Delegate Sub HideSplashEventHandler(ByVal sender As Object)
    ''' <summary>
    ''' Lets a method that takes an EmulationWorker be invoked on the UI thread with that worker as
    ''' its argument.
    ''' </summary>
    Private Delegate Sub EmulationCallback(ByVal emuObj As frmMainGUI.EmulationWorker)
    Private Delegate Sub PrintButtonDelegate(ByVal guiBtn As IMMSGUIEnumerations.GUIMainToolBar_gui)
    Private Delegate Sub HideMessageCallback()
    Public Delegate Sub KillSplashEventHandler(ByVal sender As Object)
    Private Delegate Sub ResetStateCallback()
    Public Delegate Sub LoadDBDelegate()
    Private Delegate Sub SaveStateCallback()
    Private Delegate Sub FinishCallback()
    Private Delegate Sub SyncItemCallback(ByVal sitem As GenericCommManager.mdlDeclarations.CustomSynchMGRItem)
    Private Delegate Sub RefreshTreeCallback()
    Public Delegate Sub UpdateAfterOpenDBDelegate()
    Private Delegate Sub SetStatusTextCallback(ByVal strVal As String)
    Private Delegate Sub SetToolBarCallback(ByVal gtbar As IMMSGUIEnumerations.GUIMainToolBar_gui)
    Private Delegate Sub CommandTypeCallback(ByVal sel As IMSCore.IMMSEnums.IMMSCommandType_e)
    Private Delegate Sub ControllerCallback(ByVal ct As IMSCore.CoreFramework.ControllerBase)
    Private Delegate Sub ClosePanelCallback()
    Private Delegate Sub SelectSystemNodeDelegate()
    Private Delegate Sub ReopenCallback()
    Private Delegate Sub SetMessageCallback(ByVal strVal As String)
    Private Delegate Sub UpdateMenuCallback()
    Private Delegate Sub EnableMenuCallback()
    Private Delegate Sub DisableMenuCallback()
    Private Delegate Sub SetWindowStateCallback(ByVal ws As System.Windows.Forms.FormWindowState)
    ''' <summary>
    ''' Returns the Boolean result of running the task back to the thread that called Invoke.
    ''' </summary>
    Private Delegate Function RunTaskCallback(ByVal tsk As GenericCommManager.BasicTask) As Boolean
    Private Delegate Sub GuiStatusInvoker(ByVal st As GenericCommManager.mdlDeclarations.GuiStatus)
    Private Delegate Sub SaveDbInvoker(ByVal strPath As String)

#End Region 'More Delegates

End Class 'frmMainGUI
