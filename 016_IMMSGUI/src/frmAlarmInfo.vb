Imports GenericCommManager
Imports IMSCore.CoreFramework

''' <summary>
''' The alarm information window of the AlarmInfo command: the alarms of the controller, or of
''' every controller of the site, the command came from. Clear alarms clears them in the database
''' and asks the home screen to refresh (RefreshHomeScreen).
''' </summary>
Public Class frmAlarmInfo
    Inherits System.Windows.Forms.Form

    Public Event RefreshHomeScreen(ByVal sender As Object)

    Private ReadOnly lvwAlarms As New ListView() With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
    Private ReadOnly btnClear As New Button() With {.Dock = DockStyle.Bottom}
    Private ReadOnly _controllers As New List(Of ControllerBase)
    Private ReadOnly _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("frmAlarmInfo")

    Public Sub New()
        Text = I18n.GetString("TOOL_ALARMS_1125")
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(520, 300)
        btnClear.Text = I18n.GetString("FRMM_CLEARAL_1003")
        lvwAlarms.Columns.Add("Controller", 140)
        lvwAlarms.Columns.Add("Date", 140)
        lvwAlarms.Columns.Add("Type", 160)
        lvwAlarms.Columns.Add("Duration", 70)
        Controls.Add(lvwAlarms)
        Controls.Add(btnClear)
        AddHandler btnClear.Click, AddressOf ClearAlarms
    End Sub

    ''' <summary>Shows the alarms of the command's source: a controller, or the controllers of a site.</summary>
    Public Sub ShowCustom(ByVal command As AlarmCommand, ByVal sys As IMMSSystem)
        Try
            ' Cleared first so that a second ShowCustom replaces the earlier rows; a source that
            ' is neither a site nor a controller leaves the list empty and the window shows no
            ' alarms.
            _controllers.Clear()
            If TypeOf command.SourceObject Is SiteBase Then
                For Each c As ControllerBase In CType(command.SourceObject, SiteBase).SiteControllers
                    _controllers.Add(c)
                Next
            ElseIf TypeOf command.SourceObject Is ControllerBase Then
                _controllers.Add(CType(command.SourceObject, ControllerBase))
            End If
            lvwAlarms.Items.Clear()
            For Each c As ControllerBase In _controllers
                ' Controllers without an alarm list are skipped, so they add no rows.
                If c.AlarmList Is Nothing Then Continue For
                For Each a As Alarm In c.AlarmList
                    ' One row per alarm, with cells in the order of the four columns added in the
                    ' constructor.
                    lvwAlarms.Items.Add(New ListViewItem(New String() {c.ControllerName, a.AlarmDate.ToString(), a.AlarmType.ToString(), a.Duration.ToString()}))
                Next
            Next
            ' Show is modeless, so ClearAlarms later works on the controllers collected here.
            Show()
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub ClearAlarms(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The Using block closes the connection even when a clear throws.
            Using cn As New SqlClient.SqlConnection(mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)
                If cn.State <> ConnectionState.Open Then cn.Open()
                For Each c As ControllerBase In _controllers
                    ' Each controller is cleared in the database and then in memory; if a call
                    ' throws, earlier controllers stay cleared, later ones keep their alarms, and
                    ' the rows and event below are skipped.
                    IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.ClearAlarmsByController(cn, c)
                    If c.AlarmList IsNot Nothing Then c.AlarmList.Clear()
                Next
            End Using
            ' The rows are removed and the home screen is asked to refresh only after every
            ' controller was cleared.
            lvwAlarms.Items.Clear()
            RaiseEvent RefreshHomeScreen(Me)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
