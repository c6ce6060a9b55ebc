' Lets the user edit a note's text and recurrence in a dialog, working on a cloned copy of the
' note. The caller builds the form with a reference date, then assigns NoteReference, which either
' copies an existing note or creates a default one. The radio buttons and the text box write only
' to the copy held in mdlUnalteredNote. OK copies date, message and recurrence from that copy back
' onto NoteReference, while Cancel leaves the note as it was, apart from blanking a default note's
' message.
Imports System.Windows.Forms
Imports L337Toolkit
Imports IMSCore
Imports IMSCore.CoreFramework


Public Class frmNoteInput
    Inherits System.Windows.Forms.Form

    Private mdlNote As Note
    ''' <summary>
    ''' Despite its name, this is the working copy that receives every edit; the note in mdlNote
    ''' changes only when OK is clicked.
    ''' </summary>
    Private mdlUnalteredNote As New Note
    ''' <summary>
    ''' Set only when NoteReference was assigned Nothing, so Cancel knows the note is a default one.
    ''' </summary>
    Private DefaultNote As Boolean
    ''' <summary>
    ''' Today's date with the time part removed: at 14:30 this gives today at midnight.
    ''' </summary>
    Private mdlDate As Date = DateValue(Now.ToShortDateString)
    Private UnexpectedError As New L337Toolkit.UnexpectedExceptionHandler("frmNoteInput")

    ''' <summary>
    ''' RefDate is set here so that a later NoteReference = Nothing can stamp the default note with
    ''' it.
    ''' </summary>
    Public Sub New(ByVal refDate As Date)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.RefDate = refDate

    End Sub

    Public Property RefDate() As Date
        Get
            Return mdlDate
        End Get
        Set(ByVal Data As Date)
            mdlDate = Data
        End Set
    End Property
    ''' <summary>
    ''' Assign this after construction, because the setter writes to txtNote, which
    ''' InitializeComponent creates.
    ''' </summary>
    Public Property NoteReference() As Note
        Get
            Return mdlNote
        End Get
        Set(ByVal Data As Note)
            mdlNote = Data

            'in case the NoteReferenceProperty is empty
            'create a default note, otherwise grab the message
            If Not Data Is Nothing Then
                txtNote.Text = Data.NoteMessage
                mdlUnalteredNote = Data.Clone
            Else
                ' A default note gets the reference date, NoteID -1 and a localized placeholder
                ' text, which is shown in the text box as well.
                DefaultNote = True
                'create new Note Object
                mdlNote = New Note
                'assign default values
                mdlNote.NoteDate = Me.RefDate
                mdlNote.NoteID = -1
                mdlNote.NoteMessage = GenericCommManager.I18n.GetString("CTLS_NOTE_1664")
                mdlUnalteredNote = mdlNote.Clone
                txtNote.Text = GenericCommManager.I18n.GetString("CTLS_NOTE_1664")
            End If

        End Set
    End Property

    Private Sub radNoteOnetime_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radNoteOnetime.CheckedChanged
        Try
            mdlUnalteredNote.Recurrence = IMMSEnums.EnumNoteRecurrence.Onetime
        Catch ex As Exception
            UnexpectedError.HandleException(ex, True)
        End Try
    End Sub

    Private Sub radNoteYearly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radNoteYearly.CheckedChanged
        Try
            mdlUnalteredNote.Recurrence = IMMSEnums.EnumNoteRecurrence.Yearly
        Catch ex As Exception
            UnexpectedError.HandleException(ex, True)
        End Try
    End Sub

    Private Sub radNoteWeekly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radNoteWeekly.CheckedChanged
        Try
            mdlUnalteredNote.Recurrence = IMMSEnums.EnumNoteRecurrence.Weekly
        Catch ex As Exception
            UnexpectedError.HandleException(ex, True)
        End Try
    End Sub

    Private Sub radNoteMonthly_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radNoteMonthly.CheckedChanged
        Try
            mdlUnalteredNote.Recurrence = IMMSEnums.EnumNoteRecurrence.Monthly
        Catch ex As Exception
            UnexpectedError.HandleException(ex, True)
        End Try
    End Sub

    Private Sub newNote_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNote.Validated
        ' Without an assigned NoteReference there is no copy to update.
        If mdlNote Is Nothing Then Exit Sub
        'assign the note message
        mdlUnalteredNote.NoteMessage = Trim(txtNote.Text)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            If DefaultNote Then
                ' Blanking the message of a cancelled default note lets the caller see that
                ' nothing was entered.
                Me.NoteReference.NoteMessage = ""
            End If
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            UnexpectedError.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' OK expects NoteReference to have been assigned, since each of these lines writes to
            ' it.
            Me.NoteReference.NoteDate = Me.mdlUnalteredNote.NoteDate
            Me.NoteReference.NoteMessage = Me.mdlUnalteredNote.NoteMessage
            Me.NoteReference.Recurrence = Me.mdlUnalteredNote.Recurrence
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            UnexpectedError.HandleException(ex, True)
        End Try
    End Sub

    Private Sub frmNoteInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Not Me.NoteReference Is Nothing Then
                ' Setting Checked raises the matching CheckedChanged handler, which copies the
                ' recurrence into the working copy. If no recurrence case matches, no button is
                ' checked.
                Select Case Me.NoteReference.Recurrence
                    Case IMMSEnums.EnumNoteRecurrence.Monthly
                        radNoteMonthly.Checked = True
                    Case IMMSEnums.EnumNoteRecurrence.Onetime
                        radNoteOnetime.Checked = True
                    Case IMMSEnums.EnumNoteRecurrence.Weekly
                        radNoteWeekly.Checked = True
                    Case IMMSEnums.EnumNoteRecurrence.Yearly
                        radNoteYearly.Checked = True
                End Select
            Else
                ' With no note assigned, Onetime is selected by default.
                radNoteOnetime.Checked = True
            End If
        Catch ex As Exception
            UnexpectedError.HandleException(ex, True)
        End Try
    End Sub
End Class
