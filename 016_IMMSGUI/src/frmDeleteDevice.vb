' Shows a confirmation dialog for deleting either a controller or a station, preselecting the
' matching radio button from the menu command given to the constructor. The command is stored in
' the constructor and read only when the form loads. Cancelled starts as True and only the OK
' button sets it False, so closing the window any other way reads as a cancellation. Exceptions in
' each handler go to the shared unexpected exception handler.
#Region " Imports "

Imports IMSCore
Imports IMSCore.CoreFramework
Imports L337Toolkit

#End Region

Public Class frmDeleteDevice
  Inherits System.Windows.Forms.Form

  ' source file name used by unexpected exception handler
  Private UEH As New UnexpectedExceptionHandler("frmDeleteDevice")


#Region " Windows Form Designer generated code "

  ''' <summary>
  ''' cmd may be Nothing, in which case Load leaves the radio buttons as the designer set them.
  ''' </summary>
  Public Sub New(ByVal cmd As IMMSCommand)
    MyBase.New()
    mCmd = cmd
    'This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub

#End Region

#Region " Properties "

  Private mController As ControllerBase
  Public Property Controller() As IMSCore.CoreFramework.ControllerBase
    Get
      Return Me.mController
    End Get
    Set(ByVal Value As IMSCore.CoreFramework.ControllerBase)
      Me.mController = Value
    End Set
  End Property

  ''' <summary>
  ''' Starts True so that closing from the title bar counts as a cancel.
  ''' </summary>
  Private mCancelled As Boolean = True
  Public Property Cancelled() As Boolean
    Get
      Return mCancelled
    End Get
    Set(ByVal Value As Boolean)
      mCancelled = Value
    End Set
  End Property

  Private mCmd As IMMSCommand

  Public result As System.Windows.Forms.DialogResult

#End Region

#Region " Event Handlers (Form) "

  Private Sub frmDeleteDevice_Load(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles MyBase.Load

    Try
      If Not mCmd Is Nothing Then
        ' Commands other than DeleteDevice and DeleteStation leave both radio buttons unchanged.
        Select Case mCmd.Command
          Case IMMSEnums.IMMSMenuCommand_e.DeleteDevice
            Me.radController.Checked = True
            Me.radStation.Checked = False
          Case IMMSEnums.IMMSMenuCommand_e.DeleteStation
            Me.radController.Checked = False
            Me.radStation.Checked = True

        End Select
      End If
    Catch ex As Exception
      Me.UEH.HandleException(ex, True)
    End Try

  End Sub

#End Region

#Region " Event handlers (Buttons) "

  Private Sub btnOK_Click(ByVal sender As System.Object, _
                          ByVal e As System.EventArgs) _
                          Handles btnOK.Click
    Try
      ' Set before Close so the flag is already final when the caller resumes after the form
      ' closes.
      mCancelled = False
      Me.Close()
    Catch ex As Exception
      Me.UEH.HandleException(ex, True)
    End Try

  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) _
                              Handles btnCancel.Click

    Try
      mCancelled = True
      Me.Close()
    Catch ex As Exception
      Me.UEH.HandleException(ex, True)
    End Try

  End Sub

#End Region


End Class
