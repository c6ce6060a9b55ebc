' Windows Forms user control that hosts a sensor child control and a settings child control, hands
' both the same controller object, and relays their events upward. Setting Controller or calling
' Populate pushes the stored controller into both children. Each relay handler re-raises a child
' event inside Try/Catch, so a failure in an outer listener goes to ueh instead of escaping into
' the child's code. ForceFocusLost moves onto the UI thread before it reaches the settings child.
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports L337Toolkit

Public Class ctlControllerHardware

    ''' <summary>
    ''' Shared exception handler, named after this control, that every Catch block in the class
    ''' reports to.
    ''' </summary>
    Dim ueh As New UnexpectedExceptionHandler("ctlControllerHardware")

    Private Delegate Sub ForceFocusLostInvoker()

#Region "Public Events"

    Public Event SendFlowSensorAndSensorConfiguration(ByVal sender As Object, ByVal ctlr As ACCController)
    Public Event PumpMasterValveData1Changed(ByVal pmtv As ACCPMVSettingType_e)
    Public Event PumpMasterValveData2Changed(ByVal pmtv As ACCPMVSettingType_e)
    Public Event ModifyController(ByVal curCtlr As ControllerBase, ByVal ctlrType As ControllerType_e)
    Public Event SetContactInfo(ByVal sender As Object, ByVal ctlr As ControllerBase)
    Public Event RefreshProgrammingScreen()

#End Region

#Region "Public Properties"
    Public Property Controller() As ControllerBase
        Get
            Return _controller
        End Get
        Set(ByVal value As ControllerBase)
            ' The backing field is written first, so the getter and Populate return the new value
            ' even if a child's setter throws.
            _controller = value
            CtlACCSensor1.Controller = value
            CtlControllerSettings1.Controller = value
        End Set
    End Property

    ''' <summary>
    ''' Re-sends the stored controller to both children without changing it. If no controller was
    ''' ever set, both children receive Nothing.
    ''' </summary>
    Public Sub Populate()
        'set which information to show
        Try
            CtlACCSensor1.Controller = _controller
            CtlControllerSettings1.Controller = _controller
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Public Property SystemReference() As IMMSSystem
        Get
            Return _sys
        End Get
        Set(ByVal value As IMMSSystem)
            _sys = value
        End Set
    End Property
#End Region

#Region "Private Properties"
    ''' <summary>
    ''' Only stored and returned here, and never passed on to the child controls.
    ''' </summary>
    Private WithEvents _sys As IMMSSystem
    Private WithEvents _controller As ControllerBase
#End Region

#Region "Methods"
    ''' <summary>
    ''' The sender is replaced with Me, so outer listeners see this control as the source.
    ''' SetContactInfo instead forwards the child's own sender.
    ''' </summary>
    Private Sub Controller_SendFlowSensorAndSensorConfiguration(ByVal sender As Object, ByVal ctlr1 As ACCController) Handles CtlACCSensor1.SendFlowSensorAndSensorConfiguration
        Try
            RaiseEvent SendFlowSensorAndSensorConfiguration(Me, ctlr1)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Public Sub New()
        InitializeComponent()
        Try
            ' Double buffering together with UserPaint and AllPaintingInWmPaint reduces flicker.
            ' UpdateStyles applies the new flags to the control that InitializeComponent has
            ' already built.
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
            UpdateStyles()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Public Sub ForceFocusLost()
        Try
            ' When called from a worker thread, Invoke runs this same method on the UI thread and
            ' waits for it. Exit Sub then stops the child call from running a second time on the
            ' wrong thread.
            If InvokeRequired Then
                Invoke(New ForceFocusLostInvoker(AddressOf ForceFocusLost))
                Exit Sub
            End If

            CtlControllerSettings1.ForceFocusLost()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Has no arguments to pass on, so it only signals the outer form.
    ''' </summary>
    Private Sub CtlControllerSettings1_RefreshProgrammingScreen() Handles CtlControllerSettings1.RefreshProgrammingScreen
        Try
            RaiseEvent RefreshProgrammingScreen()
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub CtlControllerSettings1_SetContactInfo(ByVal sender As Object, ByVal ctlr As ControllerBase) Handles CtlControllerSettings1.SetContactInfo
        Try
            RaiseEvent SetContactInfo(sender, ctlr)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Passes on the current controller and the requested type unchanged, leaving any change of
    ''' controller to the outer listener.
    ''' </summary>
    Private Sub CtlControllerSettings1_ModifyController(ByVal curCtlr As ControllerBase, ByVal ctlrType As ControllerType_e) Handles CtlControllerSettings1.ModifyController
        Try
            RaiseEvent ModifyController(curCtlr, ctlrType)
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Sub

#End Region
End Class
