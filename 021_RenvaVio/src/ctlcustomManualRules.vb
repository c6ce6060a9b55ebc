' A user control that shows up to four custom manuals from an ACCController in four child
' ctlCustomManual controls and relays their events to its own host. The constructor must fill
' customManualctlArray before any controller is assigned, because SetControls indexes that array.
' Assigning Controller rebinds the children on the UI thread and sets which child buttons are
' enabled based on the user type. Send, Run and Start requests from any child are re-raised
' unchanged, and the Send All button raises SendAll.
Imports System.Data.SqlClient
Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports GenericCommManager.IMMSGenericDeviceBase
Imports GenericCommManager.mdlApplicationFeatures

Public Class ctlcustomManualRules

    Public Event SendCustomManual(ByVal cm As CustomManual)
    Public Event RunCustomManual(ByVal cm As CustomManual)
    Public Event StartCustomManual(ByVal cm As CustomManual)
    Public Event SendAll(ByVal sender As Object)

    Dim cptHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("ctlCustomManuals")

    Sub New()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitArrayLists()

        Try
            FormatFormControl()
        Catch thisException As Exception
            cptHandler.HandleException(thisException, True)
        End Try
    End Sub

    Private Sub FormatFormControl()
        Try
            Try
                Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
                Me.UpdateStyles()
            Catch ex As Exception
            End Try

            ' Only direct children of this control are themed here; controls nested inside them
            ' are passed to ApplyControlTheme but not iterated.
            For Each ctl As Control In Me.Controls
                IMMSControlsSupport.ApplyControlTheme(ctl)
            Next
        Catch thisException As Exception
            cptHandler.HandleException(thisException, True)
        End Try
    End Sub

    ''' <summary>
    ''' VB array bounds are inclusive, so (3) gives four slots, 0 to 3, one per child control.
    ''' </summary>
    Dim customManualctlArray(3) As ctlCustomManual

    ''' <summary>
    ''' Must run before SetControls, otherwise the array slots are Nothing when bound.
    ''' </summary>
    Private Sub InitArrayLists()
        customManualctlArray(0) = Me.CtlCustomManual1
        customManualctlArray(1) = Me.CtlCustomManual2
        customManualctlArray(2) = Me.CtlCustomManual3
        customManualctlArray(3) = Me.CtlCustomManual4
    End Sub

    Dim cntroller As ACCController

    Public Property Controller() As ACCController
        Get
            Return cntroller
        End Get
        Set(ByVal Value As ACCController)
            cntroller = Value

            SetControls()
        End Set
    End Property

    Private Delegate Sub SetControlsInvoker()

    Private Sub SetControls()
        Try
            ' If called off the UI thread, the call re-enters itself through Invoke on the
            ' control's thread and then returns, so the binding below only ever runs on the UI
            ' thread.
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlsInvoker(AddressOf SetControls))
                Exit Sub
            End If

            If Me.Controller Is Nothing Then Exit Sub

            ' Items past index 3 are skipped, so a list of 6 binds items 0 to 3 only; a list of 2
            ' binds slots 0 and 1, and slots 2 and 3 keep whatever they held before.
            For i As Integer = 0 To Me.Controller.CustomManualList.Count - 1
                If i <= 3 Then
                    customManualctlArray(i).Controller = Me.Controller
                    customManualctlArray(i).CustomManual = Me.Controller.CustomManualList.Item(i)

                    ' Operators can only start a manual; every other user type gets all five
                    ' buttons.
                    If ApplicationFeaturesManager.UserType = EnumUserType.Operator Then
                        customManualctlArray(i).btnEdit.Enabled = False
                        customManualctlArray(i).btnRetrieve.Enabled = False
                        customManualctlArray(i).btnSend.Enabled = False
                        customManualctlArray(i).btnStart.Enabled = True
                        customManualctlArray(i).btnSendAndStart.Enabled = False
                    Else
                        customManualctlArray(i).btnEdit.Enabled = True
                        customManualctlArray(i).btnRetrieve.Enabled = True
                        customManualctlArray(i).btnSend.Enabled = True
                        customManualctlArray(i).btnStart.Enabled = True
                        customManualctlArray(i).btnSendAndStart.Enabled = True
                    End If
                End If
            Next

        Catch thisException As Exception
            cptHandler.HandleException(thisException, True)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all four children, passing the child's CustomManual through as-is so the
    ''' host need not know which child raised it.
    ''' </summary>
    Private Sub CtlCustomManual_RunCustomManual(ByVal cm As IMSCore.CoreFramework.CustomManual) Handles CtlCustomManual1.RunCustomManual, _
        CtlCustomManual2.RunCustomManual, CtlCustomManual3.RunCustomManual, CtlCustomManual4.RunCustomManual
        Try
            RaiseEvent RunCustomManual(cm)
        Catch thisException As Exception
            cptHandler.HandleException(thisException, True)
        End Try
    End Sub
    Private Sub CtlCustomManual_SendCustomManual(ByVal cm As IMSCore.CoreFramework.CustomManual) Handles CtlCustomManual1.SendCustomManual, _
        CtlCustomManual2.SendCustomManual, CtlCustomManual3.SendCustomManual, CtlCustomManual4.SendCustomManual
        Try
            RaiseEvent SendCustomManual(cm)
        Catch thisException As Exception
            cptHandler.HandleException(thisException, True)
        End Try
    End Sub


    Private Sub CtlCustomManual_StartCustomManual(ByVal cm As IMSCore.CoreFramework.CustomManual) Handles CtlCustomManual1.StartCustomManual, _
        CtlCustomManual2.StartCustomManual, CtlCustomManual3.StartCustomManual, CtlCustomManual4.StartCustomManual
        Try
            RaiseEvent StartCustomManual(cm)
        Catch thisException As Exception
            cptHandler.HandleException(thisException, True)
        End Try
    End Sub

    ''' <summary>
    ''' SendAll carries this control as sender, not the button.
    ''' </summary>
    Private Sub btnSendAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendAll.Click
        Try
            RaiseEvent SendAll(Me)
        Catch thisException As Exception
            cptHandler.HandleException(thisException, True)
        End Try
    End Sub

End Class
