' Lists the names of files in one directory that match a filter and lets the user pick one,
' reporting the choice through DialogResult and SelectedFile. Callers set DirectoryPath and
' FileFilter before showing the form, because Load reads both to fill the list. Only the top level
' of the directory is searched. OK or a double-click stores the list's current text, and Cancel
' leaves SelectedFile unchanged.
Option Compare Text
Option Strict On
Option Explicit On
Imports System.Windows.Forms
Imports System.IO

Public Class frmSelectFile

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try

            Me.DialogResult = DialogResult.OK
            ' The list holds bare file names, so a caller needing a full path must combine
            ' SelectedFile with DirectoryPath.
            strSelectedFile = ListBox1.Text
            Me.Close()

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Try

            Me.DialogResult = DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub
    Private eh As L337Toolkit.UnexpectedExceptionHandler = New L337Toolkit.UnexpectedExceptionHandler("frmSelectFile")

    Private Sub frmSelectFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim foundFile As String

            ' If DirectoryPath is unset or names a missing directory, GetFiles throws. The
            ' exception goes to eh and the list stays empty.
            For Each foundFile In My.Computer.FileSystem.GetFiles(strDirectoryPath, FileIO.SearchOption.SearchTopLevelOnly, strFileFilter)

                ListBox1.Items.Add(My.Computer.FileSystem.GetName(foundFile))

            Next
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub

    Private strSelectedFile As String
    Public ReadOnly Property SelectedFile() As String
        Get
            Return strSelectedFile
        End Get
    End Property

    Private strFileFilter As String
    Public Property FileFilter() As String
        Get
            Return strFileFilter
        End Get
        Set(ByVal value As String)
            strFileFilter = value
        End Set
    End Property

    Private strDirectoryPath As String
    Public Property DirectoryPath() As String
        Get
            Return strDirectoryPath
        End Get
        Set(ByVal value As String)
            strDirectoryPath = value
        End Set
    End Property

    ''' <summary>
    ''' A double-click runs the same OK path, so it sets DialogResult and SelectedFile exactly as
    ''' the button does.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        OK_Button_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Only changes the label text, so it can be called before the form is shown.
    ''' </summary>
    Public Sub SetHeaderText(ByVal strText As String)
        Try

            lblHeader.Text = strText
        Catch ex As Exception
            eh.HandleException(ex, True)
        End Try
    End Sub
End Class
