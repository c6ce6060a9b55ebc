' Runs a dialog that asks for a new map layer name, checks it against the layers in the supplied
' SMDB, and passes the resulting layer to listeners through the NewLayer event. The caller sets
' Database, directly or through InitForm, and can set ClientDB, which translates the captions as
' soon as it is assigned. Each edit re-checks the trimmed name and turns the OK button on or off.
' The Validating handler, which runs when focus leaves the text box, is the only place that
' creates the candidate layer. The OK click then rebuilds that layer as the chosen kind, raises
' the event and closes the dialog.
Option Compare Text

Imports System.ComponentModel
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports L337Toolkit

Public Class frmAddNewLayer
	Inherits System.Windows.Forms.Form
    Implements Fenlazo.Surveyor.SurveyorGraphics.Tools.IMapTranslation

	''' <summary>
	''' Cancel skips validation so the dialog can be dismissed while the name field holds a rejected
	''' value, since a failed Validating would otherwise keep focus in the text box.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		Me.btnCancel.CausesValidation = False
    End Sub

    Private m_db As SMDB
    Private l_initLayerName As String
    ''' <summary>
    ''' Reports exceptions caught in the handlers, labelled with this form's name.
    ''' </summary>
    Dim m_UnhandledException As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmAddNewLayer")
    ''' <summary>
    ''' Raised only from the OK click, carrying the layer built from the validated name and the
    ''' chosen option.
    ''' </summary>
    Public Event NewLayer(ByVal sender As Object, ByVal olay As SMLayer)
    ''' <summary>
    ''' Candidate layer, set only by Validating on a Valid name and cleared whenever a check fails;
    ''' while it is Nothing, OK just closes.
    ''' </summary>
    Private m_layer As SMLayer
    Private l_eLayType As eLayType = eLayType.User

    Private Enum eLayType
        User
        Pipe
        MGRP
    End Enum

    Public Property Database() As Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB
        Get
            Return m_db
        End Get
        Set(ByVal Value As Fenlazo.Surveyor.SurveyorGraphics.Database.SMDB)
            m_db = Value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing argument leaves any earlier Database in place; on an exception the error is
    ''' reported and the dialog closes.
    ''' </summary>
    Public Sub InitForm(ByRef DB As SMDB)
        Try
            If Not DB Is Nothing Then
                Me.Database = DB
            End If

        Catch ex As Exception
            m_UnhandledException.HandleException(ex, True)
            Me.Close()
        End Try
    End Sub

    '*************************************************************************************************************8
    'Before we can update the m_layer with the new layer, find out whether the name selected
    'by the user is a duplicate from the present collection of
    'layers in the map (m_db.layers)
    '*************************************************************************************************************8
    Private Sub txtLayerName_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtLayerName.Validating
        Try
            ' Stored trimmed so OK builds the layer from exactly the name that was checked, e.g. "
            ' Roads " becomes "Roads".
            Me.l_initLayerName = Trim(txtLayerName.Text)
            ' Without a database no check runs and m_layer keeps its previous value.
            If Not Me.Database Is Nothing Then
                Select Case Me.Database.IsValidLayerName(l_initLayerName)
                    Case eLayerValidationCode.LayerExist
                        MsgBox("Layer already exists!", MsgBoxStyle.Exclamation)
                        m_layer = Nothing
                        Me.btnOkay.Enabled = False
                        ' Cancelling holds focus in the text box until the name is changed.
                        e.Cancel = True

                    Case eLayerValidationCode.InvalidCharacter
                        MsgBox("Layer names cannot contain the following characters < > / \ : ; ? * | = ` [ ] { } """)
                        m_layer = Nothing
                        Me.btnOkay.Enabled = False
                        e.Cancel = True

                    Case eLayerValidationCode.Valid
                        Dim lay As SMLayer = New SMLayer(Me.l_initLayerName, eLayerType.User)
                        m_layer = lay
                        Me.btnOkay.Enabled = True

                    ' Unlike the two cases above, this disables OK without a message and lets
                    ' focus move on.
                    Case eLayerValidationCode.NotValid
                        m_layer = Nothing
                        Me.btnOkay.Enabled = False
                End Select
            End If
        Catch ex As Exception
            m_UnhandledException.HandleException(ex, True)
        End Try
    End Sub

	Private Sub btnOkay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOkay.Click
		Try
			If Not m_layer Is Nothing Then
                ' The validated SMLayer is replaced by one of the chosen kind, or kept if no
                ' option is checked; all kinds get eLayerType.User, so "Roads" with optPipeLayer
                ' checked yields SMPipeLayer("Roads", User).
                If Me.optionCustom.Checked Then
                    ' User Defined Layer
                    m_layer = New SMLayer(Me.l_initLayerName, eLayerType.User)
                ElseIf Me.optPipeLayer.Checked Then
                    ' Pipe Layer
                    m_layer = New SMPipeLayer(Me.l_initLayerName, eLayerType.User)
                ElseIf Me.optMGRPLayer.Checked Then
                    ' MGRP Layer
                    m_layer = New SMMGRPLayer(Me.l_initLayerName, eLayerType.User)
                End If
                RaiseEvent NewLayer(Me, m_layer)
                ' The name is taken now; Mono would check it again on Close and keep the dialog open.
                Me.txtLayerName.CausesValidation = False
			End If
			' Reached on both paths, so an OK click with no candidate layer acts like Cancel.
			Me.Close()
		Catch ex As Exception
			m_UnhandledException.HandleException(ex, True)
		End Try
	End Sub

	''' <summary>
	''' Keeps OK in step with the name on every edit but never creates the layer; a Valid name only
	''' enables OK, and Validating, which fires as focus moves to the button, supplies m_layer.
	''' </summary>
	Private Sub txtLayerName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLayerName.TextChanged
		Try
			Dim name As String
            name = Trim(Me.txtLayerName.Text)
			If Not Me.Database Is Nothing Then
                Select Case Me.Database.IsValidLayerName(name)
                    Case eLayerValidationCode.LayerExist
                        m_layer = Nothing
                        Me.btnOkay.Enabled = False

                    Case eLayerValidationCode.InvalidCharacter
                        ' Shown on every edit that leaves a forbidden character in the name, not
                        ' only once.
                        MsgBox("Layer names cannot contain the following characters < > / \ : ; ? * | = ` [ ] { } """)
                        m_layer = Nothing
                        Me.btnOkay.Enabled = False

                    Case eLayerValidationCode.Valid
                        Me.btnOkay.Enabled = True

                    Case eLayerValidationCode.NotValid
                        m_layer = Nothing
                        Me.btnOkay.Enabled = False
                End Select
            End If
        Catch ex As Exception
            m_UnhandledException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            m_UnhandledException.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmAddNewLayer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A failed validation marks the close as cancelled; clearing that for user-initiated
        ' closes lets the close box work while the name is rejected.
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
            e.Cancel = False
        End If
    End Sub

	Private Sub frmAddNewLayer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Puts the caret in the name box so typing can start at once.
		Me.txtLayerName.Select()
    End Sub
    Private m_ClientDBdriver As IFenlazoCentralDatabase
    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return m_ClientDBdriver
        End Get
        Set(ByVal Value As IFenlazoCentralDatabase)
            ' Assigning a non-null driver immediately retranslates the captions, so it must be set
            ' after construction; assigning Nothing leaves the current texts.
            m_ClientDBdriver = Value
            If Not Value Is Nothing Then
                LoadTranslations()
            End If
        End Set
    End Property
#Region "Translations"
    Private Sub LoadTranslations()
        'Translate Items recognized by this form:
        Try
            Me.Text = TranslateMapItem("SMGP_ADDLAY_122")
            Me.lblEnterLayerName.Text = TranslateMapItem("SMGP_LAYNAME_123")
            Me.grpType.Text = TranslateMapItem("SMGP_LAYTYPE_124")
            Me.optionCustom.Text = TranslateMapItem("SMGP_LAYCUST_125")
            Me.optMGRPLayer.Text = TranslateMapItem("SMGP_MGRPLAY_127")
            Me.optPipeLayer.Text = TranslateMapItem("SMGP_PIPELAY_126")
            Me.btnOkay.Text = TranslateMapItem("SMGP_OK_128")
            Me.btnCancel.Text = TranslateMapItem("SMGP_CAN_129")
        Catch ex As Exception
            m_UnhandledException.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' With no ClientDB the key itself is returned as the caption, and any exception from the
    ''' lookup yields an empty string.
    ''' </summary>
    Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            If Not ClientDB Is Nothing Then
                Return ClientDB.TranslateMapItem(key)
            Else
                Return key
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region
End Class
