''' <summary>
''' The history of the main screens shown (home, program, overview, analysis), for the Back button:
''' Add records a screen, BackScreen steps back one and CurrentScreen is the screen now shown.
''' </summary>
Public Class ScreenMGR
    Private ReadOnly _screens As New List(Of IMMSGUIEnumerations.GUIMainToolBar_gui)

    Public Sub Clear()
        _screens.Clear()
    End Sub

    Public Sub Add(ByVal screen As IMMSGUIEnumerations.GUIMainToolBar_gui)
        _screens.Add(screen)
    End Sub

    ''' <summary>Drops the current screen and returns the one before it (home when none is left).</summary>
    Public Function BackScreen() As IMMSGUIEnumerations.GUIMainToolBar_gui
        If _screens.Count > 0 Then _screens.RemoveAt(_screens.Count - 1)
        Return CurrentScreen()
    End Function

    Public Function CurrentScreen() As IMMSGUIEnumerations.GUIMainToolBar_gui
        If _screens.Count = 0 Then Return IMMSGUIEnumerations.GUIMainToolBar_gui.homebutton
        Return _screens(_screens.Count - 1)
    End Function
End Class
