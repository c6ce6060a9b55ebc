' Shows a checkable list of toolbars and lets the user toggle their visibility. The constructor
' stores the host mode, database and entries collection, then fills the list. Each check change
' writes the new state into the matching entry and raises ChangeToolBarVisibility with that entry,
' so a listener can show or hide the toolbar. Captions come from TranslateMapItem, which depends
' on ClientDB.
Option Compare Text
Option Strict On
Option Explicit On 

Imports System.Windows.Forms
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports L337Toolkit

Partial Public Class frmConfigureToolbars
    Implements IMapTranslation

    Private m_ExceptionHandler As New UnexpectedExceptionHandler("frmConfigureToolbars")
    Private m_Flag As Boolean

    Private m_DefaultEntries As New SMToolbarEntries
    Private m_HostMode As eMapHostApplicationMode
    Private m_ToolbarEntries As SMToolbarEntries
    Private m_ClientDB As Tools.IFenlazoCentralDatabase

    Public Delegate Sub ChangeToolBarVisibilityEventHandler(ByVal tbe As SMToolbarEntry)

    Public Event ChangeToolBarVisibility As ChangeToolBarVisibilityEventHandler

    Public Sub New(ByVal eHAM As eMapHostApplicationMode, ByRef tbarEntries As SMToolbarEntries, ByVal sysref As IFenlazoCentralDatabase)
        MyBase.New()

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ListViewToolbars.Items.Clear()
            m_HostMode = eHAM
            ' ClientDB is assigned before LoadToolbarEntries because the captions are translated
            ' through it; without it the raw keys would be shown.
            ClientDB = sysref
            ToolbarEntries = tbarEntries
            LoadToolbarEntries()

            Me.Text = TranslateMapItem("TBARS_CONFTBARS_56")

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Property ToolbarEntries() As SMToolbarEntries
        Get
            Return m_ToolbarEntries
        End Get

        Set(ByVal Value As SMToolbarEntries)
            m_ToolbarEntries = Value

        End Set
    End Property

    ''' <summary>
    ''' Entries of drawing type or no type are skipped. Every other entry becomes an item tagged
    ''' with that entry and checked to match its IsVisible.
    ''' </summary>
    Private Sub LoadToolbarEntries()
        Try
            Dim lvi As ListViewItem
            Dim tbe As SMToolbarEntry
            For Each tbe In ToolbarEntries.Values
                If tbe.ToolbarType <> SMDeclarations.eToolbarTypes.eDrawing AndAlso tbe.ToolbarType <> SMDeclarations.eToolbarTypes.eNone Then
                    lvi = New ListViewItem
                    ' m decides whether the item is added, and Option Compare Text makes the name
                    ' match case-insensitive. For example, a "Graphic Properties" entry in
                    ' eScopeStandalone mode, or any entry named "Drawing", gets m False and is
                    ' left out.
                    Dim m As Boolean = True
                    Select Case tbe.Name
                        Case "Standard" : lvi.Text = TranslateMapItem("TBARS_STAND_102")
                        Case "Graphic Properties" : If m_HostMode = eMapHostApplicationMode.eScopeStandalone Then m = False
                            lvi.Text = TranslateMapItem("TBARS_GRPHPROPS_103")
                        Case "Drawing" : lvi.Text = TranslateMapItem("TBARS_DRAWING_106") : m = False
                        Case "Status Bar" : lvi.Text = TranslateMapItem("TBARS_STATUSBAR_104")
                        Case "Layers" : lvi.Text = "Layers"
                    End Select

                    lvi.Tag = tbe
                    If tbe.IsVisible Then
                        lvi.Checked = True
                    Else
                        lvi.Checked = False
                    End If
                    If m Then ListViewToolbars.Items.Add(lvi)
                End If
            Next

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ListViewToolbars_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) _
            Handles ListViewToolbars.ItemCheck
        Try
            Dim lv As ListView = CType(sender, ListView)
            Dim lvi As ListViewItem = lv.Items(e.Index)
            If Not lvi.Tag Is Nothing Then
                Dim tbe As SMToolbarEntry = CType(lvi.Tag, SMToolbarEntry)

                ' ItemCheck fires before the check state changes, so lvi.Checked still holds the
                ' old value and its negation is the new one; unchecking a checked item sets
                ' IsVisible to False. The entry is looked up by name in ToolbarEntries.
                Me.ToolbarEntries(tbe.Name).IsVisible = Not lvi.Checked
                RaiseEvent ChangeToolBarVisibility(tbe)
            End If

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Property ClientDB() As IFenlazoCentralDatabase
        Get
            Return m_ClientDB
        End Get
        Set(ByVal Value As IFenlazoCentralDatabase)
            m_ClientDB = Value
        End Set
    End Property

    Public Function TranslateMapItem(ByVal key As String) As String Implements IMapTranslation.TranslateMapItem
        Try
            ' Without a database the key itself is returned as the caption, while an exception
            ' during the lookup returns an empty string.
            Return If(Me.ClientDB IsNot Nothing, Me.ClientDB.TranslateMapItem(key), key)

        Catch ex As Exception
            Return ""

        End Try
    End Function
End Class
