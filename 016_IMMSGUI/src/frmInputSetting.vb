' A modal dialog that collects one runtime value from the user and exposes it through Runtime.
' Assigning Controller chooses the input control: an ACCController gets the CtlBasicHMS1 time
' entry, preset to one minute, and any other controller gets the udRuntime spinner. Min, Max and
' Stepl pass their values straight on to the spinner. OK reads whichever control is in use into
' Runtime, and the caller sees that value only after the dialog closes with DialogResult.OK.
Option Strict On
Option Explicit On

Public Class frmInputSetting


    ''' <summary>
    ''' Passes exceptions caught in GetIsACCController to a shared handler; the Controller setter
    ''' does not use it.
    ''' </summary>
    Private ueh As New L337Toolkit.UnexpectedExceptionHandler("frmInputSetting")
    Private _Runtime As Long
    Private _Min As Long
    Private _Max As Long
    Private _Stepl As Integer

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Private _Controller As IMSCore.CoreFramework.ControllerBase
    Public Property Controller() As IMSCore.CoreFramework.ControllerBase
        Set(ByVal Value As IMSCore.CoreFramework.ControllerBase)
            _Controller = Value
            ' Any exception thrown while the controls are being configured is swallowed, so the
            ' dialog still opens with its previous control visibility.
            Try
                ' Assigning Nothing stores it but leaves both controls' visibility unchanged.
                If Not Value Is Nothing Then
                    If TypeOf Value Is IMSCore.CoreFramework.ACCController Then
                        Me.CtlBasicHMS1.Controller = Value
                        Me.CtlBasicHMS1.Visible = True
                        Me.CtlBasicHMS1.Time = New TimeSpan(0, 1, 0)

                        Me.udRuntime.Visible = False

                    Else
                        ' If the controller is not an ACCController then hide the ACCControl
                        Me.CtlBasicHMS1.Visible = False
                        Me.udRuntime.Visible = True
                    End If
                End If

            Catch ex As Exception

            End Try
        End Set
        Get
            Return _Controller
        End Get
    End Property
    ''' <summary>
    ''' When _Controller is Nothing, no Return is reached and the function yields the Boolean
    ''' default, False, so OK falls back to the spinner.
    ''' </summary>
    Private Function GetIsACCController() As Boolean
        Try
            If Not Me._Controller Is Nothing Then
                If TypeOf Me._Controller Is IMSCore.CoreFramework.ACCController Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ueh.HandleException(ex, True)
        End Try
    End Function


    ''' <summary>
    ''' Setting Runtime does not preset either control; OK overwrites it.
    ''' </summary>
    Public Property Runtime() As Long
        Get
            Return Me._Runtime
        End Get
        Set(ByVal Value As Long)
            Me._Runtime = Value
        End Set
    End Property

    Public Property Max() As Long
        Get
            Return Me._Max
        End Get
        Set(ByVal Value As Long)
            Me._Max = Value
            Me.udRuntime.Maximum = Value
        End Set
    End Property

    Public Property Min() As Long
        Get
            Return Me._Min
        End Get
        Set(ByVal Value As Long)
            Me._Min = Value
            Me.udRuntime.Minimum = Value
        End Set
    End Property

    Public Property Stepl() As Integer
        Get
            Return Me._Stepl
        End Get
        Set(ByVal Value As Integer)
            Me._Stepl = Value
            Me.udRuntime.Increment = Value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click
        ' IIf evaluates both branches. With the preset of one minute, the ACC path stores
        ' TimeSpan(0,1,0).TotalSeconds = 60; otherwise the spinner's Decimal value is converted to
        ' Long.
        Runtime = CType(IIf(Me.GetIsACCController, CType(Me.CtlBasicHMS1.Time.TotalSeconds, Long), Me.udRuntime.Value), Long)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class 'frmInputSetting
