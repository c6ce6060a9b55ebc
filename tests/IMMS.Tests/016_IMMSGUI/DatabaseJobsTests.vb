Imports System.Reflection
Imports Xunit

' The main form's database jobs that need no server: the archival alert in its status bar and
' the ET columns that the settings screen lists on a first start.
Public Class DatabaseJobsTests

    Private Shared Sub Raise(ByVal main As IMMSGUI.frmMainGUI, ByVal handler As String, ByVal ParamArray args() As Object)
        GetType(IMMSGUI.frmMainGUI).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, If(args.Length = 0, {Nothing}, args))
    End Sub

    <Fact>
    Public Sub ArchivalCheckShowsItsAlertInTheStatusBarAndClearsIt()
        Using main As New IMMSGUI.frmMainGUI
            Dim panel As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = main.UltraStatusBar1.Panels("Alerts")
            Raise(main, "AddAlert")
            Assert.NotEqual("", panel.Text)
            Raise(main, "ClearArchivalAlerts")
            Assert.Equal("", panel.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EtColumnsDialogListsEveryColumnOnAFirstStart()
        Using main As New IMMSGUI.frmMainGUI
            Raise(main, "RestoreWindowLayout", main, EventArgs.Empty)
            Using f As New RenvaVio.frmConfigureETSettingsColumns
                f.Show()
                Dim cols = CType(GetType(RenvaVio.frmConfigureETSettingsColumns).GetField("mETColumns", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), IList)
                Assert.Equal(15, cols.Count)
            End Using
        End Using
    End Sub
End Class
