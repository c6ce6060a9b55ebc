' A dialog where the user picks a linkable controller and one of its programs before a
' semi-automatic start. Assigning ClientDB translates the captions and supplies the controllers.
' The caller also assigns CurrentController before showing the form, because Load reads its name.
' Choosing a controller refills the program list and keeps Start disabled until a program is
' chosen. After the form closes, the caller reads CurrentController, CurrentProgram and Cancelled,
' which stays True unless Start closed the form.
Option Compare Text
Imports System.Windows.Forms
Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics


Public Class frmSemiAutoStart
    Implements IMapTranslation


#Region "Private Members"

    Private _controller As ILinkableControllerObject
    Private _program As Object
    ''' <summary>
    ''' Starts True so that closing the form by any route other than a valid Start reports a
    ''' cancellation.
    ''' </summary>
    Private _actionCancelled As Boolean = True

    'Temp Dataset
    Private _cachedData As Object
    ''' <summary>
    ''' Every handler and helper in the form passes its exceptions here with the True flag instead
    ''' of letting them escape the event.
    ''' </summary>
    Private m_eh As New L337Toolkit.UnexpectedExceptionHandler("frmSemiAutoStart")
#End Region

    ''' <summary>
    ''' Gets a boolean value indicating if the user cancelled the operation.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return _actionCancelled
        End Get
    End Property

    Private Sub PopulateLinkableControllers()
        Try
            If Not Me.ClientDB Is Nothing Then
                Me.cboControllers.Items.Clear()
                ' The database returns an untyped ArrayList, and the For Each casts each item to
                ' ILinkableControllerObject. An item of another type raises InvalidCastException,
                ' which the catch hands to m_eh.
                Dim linkableControllers As ArrayList = Me.ClientDB.GetControllersColl()
                Dim controller As ILinkableControllerObject
                For Each controller In linkableControllers
                    Me.cboControllers.Items.Add(controller)
                Next
            End If
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the program list with the programs of the given controller
    ''' </summary>
    ''' <param name="controller"></param>
    ''' <remarks></remarks>
    Private Sub PopulatePrograms(ByVal controller As ILinkableControllerObject)
        Try
            If Not Me.ClientDB Is Nothing AndAlso Not controller Is Nothing Then
                Me.lstBoxPrograms.Items.Clear()
                ' Clearing the program and disabling Start first keeps a program chosen under the
                ' previous controller from being started with the new one.
                Me.CurrentProgram = Nothing
                Me.btnStart.Enabled = False
                Select Case Me.ClientDB.CentralType
                    Case eFenlazoCentralTypes.IMMS
                        ' CObj forces a late-bound call because Programs is reached through Object
                        ' rather than the interface, so this works only with Option Strict off.
                        If CObj(controller).Programs.Count > 0 Then
                            For Each program As Object In CObj(controller).Programs
                                Me.lstBoxPrograms.Items.Add(program)
                            Next
                        Else
                            Me.btnStart.Enabled = False
                        End If
                    Case eFenlazoCentralTypes.Surveyor
                        If CObj(controller).Programs.Count > 0 Then
                            For Each program As Object In CObj(controller).Programs
                                Me.lstBoxPrograms.Items.Add(program)
                            Next
                        Else
                            Me.btnStart.Enabled = False
                        End If
                    ' For these central types the list stays empty and Start stays disabled, so
                    ' nothing can be started.
                    Case eFenlazoCentralTypes.None
                    Case eFenlazoCentralTypes.Other
                End Select
            End If
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Get or set the selected linkable controller
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentController() As Tools.ILinkableControllerObject
        Get
            Return _controller
        End Get
        Set(ByVal value As Tools.ILinkableControllerObject)
            _controller = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or Sets the program of the current controller
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentProgram() As Object
        Get
            Return _program
        End Get
        Set(ByVal value As Object)
            _program = value
        End Set
    End Property

    Private Sub cboControllers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboControllers.SelectedIndexChanged
        Try
            If Not Me.cboControllers.SelectedItem Is Nothing Then

                Dim controller As ILinkableControllerObject = CType(Me.cboControllers.SelectedItem(), ILinkableControllerObject)
                Me.CurrentController = controller

                Me.PopulatePrograms(controller)

            Else
                ' When the selection is cleared, only Start is disabled. CurrentController keeps
                ' its earlier value.
                Me.btnStart.Enabled = False
            End If

        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmSemiAutoStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.PopulateLinkableControllers()
            ' Shows the name of the controller the caller assigned. The program list is filled
            ' only when cboControllers raises SelectedIndexChanged.
            Me.cboControllers.Text = CurrentController.GetName
            Return
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try

            ' The non-short-circuit And evaluates both null tests. If either reference is missing,
            ' the form stays open and Cancelled stays True.
            If Not Me.CurrentController Is Nothing And Not Me.CurrentProgram Is Nothing Then
                _actionCancelled = False
                Me.Close()
            Else
                _actionCancelled = True
            End If

        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub lstBoxPrograms_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBoxPrograms.SelectedIndexChanged
        Try
            ' The list also raises SelectedIndexChanged when its selection is cleared. This guard
            ' skips that case, so CurrentProgram and Start keep their previous state.
            If Me.lstBoxPrograms.Items.Count > 0 AndAlso Not Me.lstBoxPrograms.SelectedItem Is Nothing Then
                Me.CurrentProgram = Me.lstBoxPrograms.SelectedItem

                If Not Me.CurrentController Is Nothing And Not Me.CurrentProgram Is Nothing Then
                    Me.btnStart.Enabled = True
                Else
                    Me.btnStart.Enabled = False
                End If
            End If
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Clears both selections so that a caller reading them after a cancel gets Nothing
            ' rather than a half-finished choice.
            Me.CurrentController = Nothing
            Me.CurrentProgram = Nothing
            _actionCancelled = True
            Me.Close()
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    Private _centralDB As IFenlazoCentralDatabase
    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return _centralDB
        End Get
        Set(ByVal value As Tools.IFenlazoCentralDatabase)
            _centralDB = value
            ' Captions are translated only when a database is assigned. Assigning Nothing leaves
            ' the current captions in place.
            If Not value Is Nothing Then
                Me.L_Translate()
            End If
        End Set
    End Property

    Private Sub L_Translate()
        Try
            ' Each caption is looked up by key through TranslateMapItem. Without a database the
            ' key itself becomes the visible text.
            Me.Text = Me.TranslateMapItem("LINK_SEMIAUTO_189")
            Me.btnCancel.Text = Me.TranslateMapItem("SMGP_CAN_129")
            Me.lblController.Text = Me.TranslateMapItem("LINK_CTLR_179")
            Me.lblPrograms.Text = Me.TranslateMapItem("LINK_PROGS_184")
            Me.btnStart.Text = Me.TranslateMapItem("LINK_START_190")
        Catch ex As Exception
            m_eh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Delegates the lookup to ClientDB, returns the key unchanged when there is no database, and
    ''' returns an empty string if the lookup throws. A failed lookup therefore blanks the caption
    ''' instead of raising an error.
    ''' </summary>
    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            If Not Me.ClientDB Is Nothing Then
                Return Me.ClientDB.TranslateMapItem(key)
            End If
            Return key
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
