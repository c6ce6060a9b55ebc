Imports System.Reflection
Imports GenericCommManager.mdlApplicationFeatures
Imports Xunit

' The main form's database jobs: the archival alert in its status bar, the ET columns that the
' settings screen lists on a first start, and that start's move of the data files (against the
' SQL Server stand-in).
Public Class DatabaseJobsTests

    Private Shared Sub Raise(ByVal main As IMMSGUI.frmMainGUI, ByVal handler As String, ByVal ParamArray args() As Object)
        GetType(IMMSGUI.frmMainGUI).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, If(args.Length = 0, {Nothing}, args))
    End Sub

    ' Runs act on a main form holding unsaved changes of a SQL database whose server can no longer
    ' be reached, answering Yes to each question it asks; returns the other dialogs it opened.
    Private Shared Function OnALostServerAnsweringYes(ByVal act As Action(Of IMMSGUI.frmMainGUI)) As List(Of String)
        Dim others As New List(Of String)
        Using main As New IMMSGUI.frmMainGUI
            Dim sys As IMSCore.CoreFramework.IMMSSystem = CType(MapToolsTests.Member(main, "_Priam"), IMSCore.CoreFramework.IMMSSystem)
            sys.IsLoaded = True
            sys.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            Dim settings As DraraRen.GlobalUtility.ImmsSettings = CType(MapToolsTests.Member(main, "_settings"), DraraRen.GlobalUtility.ImmsSettings)
            settings.SQLServerName = "127.0.0.1,1"
            settings.ActiveDatabasePath = "C:\Data\Park.mdf"
            ApplicationFeaturesManager.InitSQLConnectionString(ApplicationFeaturesManager.GetConnString("127.0.0.1,1", "Park"))
            Dim t As Timer = AnsweringYes(others)
            Try
                act(main)
            Finally
                t.Stop()
                ApplicationFeaturesManager.InitSQLConnectionString("")
            End Try
        End Using
        Return others
    End Function

    ' Answers Yes to each question the main form asks, and cancels any other dialog, naming it.
    Private Shared Function AnsweringYes(ByVal others As List(Of String)) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                                   If f.GetType().FullName.Contains("MessageBox") Then
                                       f.DialogResult = DialogResult.Yes
                                   Else
                                       others.Add(f.GetType().Name)
                                       f.DialogResult = DialogResult.Cancel
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ' The user answers Yes to saving before another database is opened, and the save fails: no
    ' database is offered, so the changes stay open instead of being dropped.
    <Fact>
    Public Sub OpenFromFileStopsWhenTheSaveBeforeItFails()
        Assert.Empty(OnALostServerAnsweringYes(Sub(main) Raise(main, "ConfirmAndSaveDatabase", main, EventArgs.Empty)))
    End Sub

    ' The same in the Access switch: Yes to saving, the save fails, no Access file is asked for.
    <Fact>
    Public Sub AccessSwitchStopsWhenTheSaveBeforeItFails()
        Assert.Empty(OnALostServerAnsweringYes(Sub(main) GetType(IMMSGUI.frmMainGUI).GetMethod("IMMSExit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, Nothing)))
    End Sub

    ' Yes to leaving, Yes to saving, and the save fails: the program stays open with the changes.
    ' Leaving stores the window's settings for the user; the test keeps them from being stored.
    <Fact>
    Public Sub ExitStaysOpenWhenTheSaveBeforeItFails()
        Dim e As New System.ComponentModel.CancelEventArgs
        Dim settings As Configuration.ApplicationSettingsBase = CType(GetType(IMMSGUI.frmMainGUI).Assembly.GetType("IMMSGUI.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        Dim keep As Configuration.SettingsSavingEventHandler = Sub(s, a) a.Cancel = True
        AddHandler settings.SettingsSaving, keep
        Try
            OnALostServerAnsweringYes(Sub(main) Raise(main, "IMMSShutDown", main, e))
        Finally
            RemoveHandler settings.SettingsSaving, keep
            settings.Reload()
        End Try
        Assert.True(e.Cancel)
    End Sub

    ' The first start with no shared Settings.xml moves the install's data files; another
    ' application's database on the same server, whose files are not among them, stays attached.
    <Fact>
    Public Sub MovingTheDataFilesLeavesAnotherApplicationsDatabaseAttached()
        Dim settingsXml As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml"
        Dim kept As String = If(IO.File.Exists(settingsXml), IO.File.ReadAllText(settingsXml), Nothing)
        Dim config As String = IO.Path.Combine(IO.Path.GetDirectoryName(Assembly.GetEntryAssembly().Location), "SQLServer.config")
        Using srv As New SqlServerStandIn, main As New IMMSGUI.frmMainGUI
            IO.File.WriteAllText(config, "SQLServer=" & srv.ServerName)
            IO.File.Delete(settingsXml)
            Try
                Using cn As New SqlClient.SqlConnection(ApplicationFeaturesManager.GetConnString(srv.ServerName, "master"))
                    cn.Open()
                    Call New SqlClient.SqlCommand("CREATE DATABASE OtherApp", cn).ExecuteNonQuery()
                End Using
                main.MoveDataFiles()
                Assert.True(New SQLMOTools.SQLSMOFramework(srv.ServerName).DatabaseExists("OtherApp"))
            Finally
                IO.File.Delete(config)
                If kept IsNot Nothing Then IO.File.WriteAllText(settingsXml, kept) Else IO.File.Delete(settingsXml)
            End Try
        End Using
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
