' Form presenting map assignments that also acts as a map-item translator by forwarding lookups to
' the assigned system object. Assigning SystemReference passes it to the embedded control and, for
' a non-Nothing value, retitles the form through that same translation path.
Option Compare Text

Imports IMSCore.CoreFramework
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools

Public Class frmMapAssignments
    Implements IMapTranslation

    Private _exceptionhandler As New L337Toolkit.UnexpectedExceptionHandler("frmMapAssignments")

    Private WithEvents _systemReference As IMMSSystem

    Public Property SystemReference() As IMMSSystem
        Get
            Return _systemReference
        End Get
        Set(ByVal value As IMMSSystem)
            _systemReference = value

            ' The embedded control receives the value even when it is Nothing, so both stay in
            ' step.
            CtlMapAssignments1.SystemReference = value

            If Not value Is Nothing Then
                SystemReference_Changed()
            End If
        End Set
    End Property

    Public Sub New()
        InitializeComponent()

        Try
            ' The form is drawn 70% opaque; a failure setting this goes to the exception handler
            ' instead of aborting construction.
            Me.Opacity = 0.7
        Catch exc As Exception
            _exceptionhandler.HandleException(exc, True)
        End Try
    End Sub

    Private Sub SystemReference_Changed()
        Try
            Me.Text = TranslateMapItem("MPROP_ASSIGN_192")
        Catch exc As Exception
            _exceptionhandler.HandleException(exc, True)
        End Try
    End Sub

    Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem

        Try
            If Not SystemReference Is Nothing Then
                Return SystemReference.TranslateMapItem(key)
            End If

            ' With no system assigned the key itself is returned, so the title would read
            ' MPROP_ASSIGN_192.
            Return key
        Catch exc As Exception
            Return ""
        End Try

    End Function
End Class
