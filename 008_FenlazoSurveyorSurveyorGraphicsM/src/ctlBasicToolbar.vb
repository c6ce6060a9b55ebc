' A user-control toolbar that holds a replaceable context menu for toolbar configuration and
' relays configure requests to subscribers through the ConfigureToolbars event required by
' IConfigureToolbars. OnConfigureToolbars takes sender and EventArgs, so it can be wired as a
' click handler, and raises the parameterless event. Exceptions are routed to one shared handler
' instance.
#Region " Imports "

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports L337Toolkit


#End Region

Partial Public Class ctlBasicToolbar
    Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IConfigureToolbars


#Region " Declarations "
    ' Menu that allows user to reinit the toolbar
    Private configureToolbarsMenuPopup As New System.Windows.Forms.ContextMenu

    ''' <summary>
    ''' Field initializers run after MyBase.New and before the rest of the constructor, so this
    ''' handler already exists when the constructor's Catch block uses it.
    ''' </summary>
    Private m_exceptionHandler As New UnexpectedExceptionHandler("ctlBasicToolbar")

#End Region


#Region " Custom Events "


    ''' <summary>
    ''' Shadows hides any inherited CreateCommand member, so code holding a base-typed reference
    ''' won't see this event.
    ''' </summary>
    Public Shadows Event CreateCommand(ByVal sender As Object)


#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        ' Exceptions
        Try


        Catch ex As Exception
            m_exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets the menu that allows the user to configure the toolbars.
    ''' </summary>
    Public Property ConfigureToolbarsMenu() As ContextMenu
        Get
            Return Me.configureToolbarsMenuPopup
        End Get
        Set(ByVal Value As System.Windows.Forms.ContextMenu)
            ' Assigning replaces the reference; assigning Nothing makes the getter return Nothing.
            Me.configureToolbarsMenuPopup = Value
        End Set
    End Property

#End Region


#Region " Event Handlers "

    ''' <summary>
    ''' Raises the ConfigureToolbars event
    ''' </summary>
    Protected Sub OnConfigureToolbars(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            ' If nothing subscribes, this raises nothing; exceptions thrown by subscribers land in
            ' the Catch below.
            RaiseEvent ConfigureToolbars()

        Catch ex As Exception
            m_exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region


#Region " Interfaces "

    Public Event ConfigureToolbars() Implements Tools.IConfigureToolbars.ConfigureToolbars


#End Region


#Region " Custom Event Handlers "
    ''' <summary>
    ''' This and HandleMouseDown both handle the same MouseDown event, so each press runs both.
    ''' </summary>
    Private Sub ctlBasicToolbar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        Try

            If e.Button = Windows.Forms.MouseButtons.Right Then
            End If


        Catch ex As Exception
            m_exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub HandleMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Right Then
        End If

    End Sub

#End Region

End Class
