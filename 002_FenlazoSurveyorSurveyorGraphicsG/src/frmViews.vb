Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports Fenlazo.Surveyor.SurveyorGraphics.GraphicObjects
Imports Fenlazo.Surveyor.SurveyorGraphics.Database

''' <summary>
''' Lists the named views of a map; the selected view can be deleted. The views passed to
''' InitViews are edited in place.
''' </summary>
Public Class frmViews
    Inherits System.Windows.Forms.Form
    Implements IMapTranslation

    Private WithEvents lstViews As New ListBox
    Private WithEvents btnDelete As New Button
    Private WithEvents btnClose As New Button
    ''' <summary>
    ''' Set only by InitViews. Until it is set, Delete does nothing. Deletions change the same
    ''' SMViews object the caller passed in.
    ''' </summary>
    Private m_views As SMViews
    Private m_ClientDB As IFenlazoCentralDatabase

    Public Sub New()
        Me.Text = "Named Views"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(260, 220)
        lstViews.SetBounds(8, 8, 160, 204)
        btnDelete.SetBounds(176, 8, 76, 24)
        btnDelete.Text = "Delete"
        btnClose.SetBounds(176, 188, 76, 24)
        btnClose.Text = "Close"
        ' With ShowDialog, clicking Close ends the dialog with OK. AcceptButton lets Enter do the
        ' same.
        btnClose.DialogResult = DialogResult.OK
        Me.Controls.AddRange(New Control() {lstViews, btnDelete, btnClose})
        Me.AcceptButton = btnClose
    End Sub

    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return m_ClientDB
        End Get
        Set(ByVal Value As IFenlazoCentralDatabase)
            m_ClientDB = Value
        End Set
    End Property

    Public Sub InitViews(ByVal views As SMViews)
        m_views = views
        ' Clearing first means a second call to InitViews replaces the list rather than appending
        ' to it.
        lstViews.Items.Clear()
        ' The list holds only the view names, in SortedValues order. btnDelete_Click passes the
        ' selected name back to Remove.
        For Each v As SMView In views.SortedValues
            lstViews.Items.Add(v.Name)
        Next
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        If lstViews.SelectedItem Is Nothing OrElse m_views Is Nothing Then Return
        ' The collection is updated before the list row is removed. Removing the row first would
        ' change SelectedItem before it is read again.
        m_views.Remove(CStr(lstViews.SelectedItem))
        lstViews.Items.Remove(lstViews.SelectedItem)
    End Sub

    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        ' With no database set, the key is returned unchanged.
        If m_ClientDB Is Nothing Then Return key
        Return m_ClientDB.TranslateMapItem(key)
    End Function

End Class
