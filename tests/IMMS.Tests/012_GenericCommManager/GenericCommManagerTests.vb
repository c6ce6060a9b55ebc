Imports System.Data.SqlClient
Imports System.Threading
Imports ControllerEmulation
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures
Imports Xunit

''' <summary>
''' The tests cover the comm manager, the task scheduler, the custom-sync grid, string lookup, the
''' comm history form, the listener and the connection-string helpers; several change shared static
''' state and put it back in Finally blocks.
''' </summary>
Public Class GenericCommManagerTests

    ''' <summary>Comm server double: records the command it is handed and reports one listener item.</summary>
    Private Class FakeServer
        Implements IACCComServer, IConventionalCommServer
        ''' <summary>
        ''' Every command ExecuteCommCommand receives, in order, so a test can tell which of the two
        ''' servers ran a command.
        ''' </summary>
        Public Executed As New List(Of CommAction)
        Public Property ActiveCommand As CommAction Implements ICommServer.ActiveCommand
        Public Property ComCancelled As Boolean Implements ICommServer.ComCancelled
        Public Property IsAutoSynch As Boolean Implements ICommServer.IsAutoSynch
        Public Property LastCommReport As CommTransmissionReport Implements ICommServer.LastCommReport
        ''' <summary>
        ''' One property backs the Parent of both interfaces, so a single fake type can act as
        ''' either the ACC or the conventional server.
        ''' </summary>
        Public Property Parent As CommunicationManager Implements IACCComServer.Parent, IConventionalCommServer.Parent
        Public Property FailedCount As Short Implements IACCComServer.FailedCount, IConventionalCommServer.FailedCount
        Public Property SynchronizingObject As Object Implements IACCComServer.SynchronizingObject, IConventionalCommServer.SynchronizingObject
        Public Property AccumalateMessages As Boolean Implements IConventionalCommServer.AccumalateMessages
        Public Property CommAttempted As Boolean Implements IConventionalCommServer.CommAttempted
        Public Event PostCommListenerItem(sender As Object, cli As CommListenerItem, csa As CommServerActivityType_e) Implements ICommServer.PostCommListenerItem
        Public Event LEDStatusCh(sender As Object, ledStatus As mdlShared.LEDCommStatus_e) Implements ICommServer.LEDStatusCh
        Public Event PostCommFailureItem(sender As Object, cfi As CommFailureItem) Implements ICommServer.PostCommFailureItem
        Public Event PostCommCancelled(sender As Object) Implements ICommServer.PostCommCancelled
        Public Event PostReportForPrinting(sender As Object, dataObj As Object, colMaps As ColInfoCollection) Implements ICommServer.PostReportForPrinting
        Public Event ControllerModeAlarmsRetrieved(sender As Object, ctlr As Object) Implements IACCComServer.ControllerModeAlarmsRetrieved
        Public Event ConfigureCommServer(sender As Object, csa As CommServerActivityType_e) Implements IACCComServer.ConfigureCommServer
        Public Event ConfigureConvServer(sender As Object, csa As CommServerActivityType_e) Implements IConventionalCommServer.ConfigureCommServer
        Public Event ForcedDisconnect(sender As Object) Implements IACCComServer.ForcedDisconnect
        Public Event EnableReportButton(sender As Object) Implements IConventionalCommServer.EnableReportButton
        Public Event PostDetailedProgressInfo(sender As Object, strMSG As String) Implements IConventionalCommServer.PostDetailedProgressInfo

        ''' <summary>
        ''' Records ActiveCommand, raises one listener item with the message "done" and returns
        ''' Success; the first test expects that item in the report the manager posts.
        ''' </summary>
        Public Function ExecuteCommCommand() As CommActionResult_e Implements ICommServer.ExecuteCommCommand
            Executed.Add(ActiveCommand)
            RaiseEvent PostCommListenerItem(Me, New CommListenerItem With {.Message = "done", .CommMSGType = CommMSGType_e.Success}, CommServerActivityType_e.ACCCommunication)
            Return CommActionResult_e.Success
        End Function
        Public Sub SetSelectedObject(sysDevice As Object) Implements ICommServer.SetSelectedObject
        End Sub
        Public Sub ComFinished() Implements ICommServer.ComFinished
        End Sub
        Public Sub DoETTrickleDown(ct As IETController) Implements IACCComServer.DoETTrickleDown
        End Sub
        Public Sub SetModemLockValue(blnVal As Boolean, iModLockTimeout As Integer) Implements IACCComServer.SetModemLockValue
        End Sub
        Public Function IsModemConnected(modString As String) As Boolean Implements IACCComServer.IsModemConnected
            Return False
        End Function
        Public Sub SetSystemRef(obj As ISystem) Implements IConventionalCommServer.SetSystemRef
        End Sub
    End Class

    <Fact>
    Public Sub QueuedCommandReachesItsServerAndIsReported()
        ' Both servers are the same fake type, so only their Executed lists show which one was
        ' handed the command.
        Dim acc As New FakeServer, conv As New FakeServer
        ' The conventional server is passed first and the ACC server second, which is why the
        ' assertions below expect acc, not conv, to run the ACC command.
        Dim mgr As New CommunicationManager(conv, acc, Nothing)
        Dim report As CommTransmissionReport = Nothing
        Dim done As New ManualResetEvent(False)
        ' The report may be posted from another thread, so the handler stores it and signals the
        ' event, and the test waits on that event before reading report.
        AddHandler mgr.PostLastCommReport, Sub(s, r)
                                               report = r
                                               done.Set()
                                           End Sub
        mgr.SystemObject = New Object
        ' DevType ACCControllerType is what should route the command to the ACC server rather than
        ' the conventional one.
        Dim cmd As New CommAction With {.Action = CommActionType_e.ControllerComCheck, .DevType = DeviceType_e.ACCControllerType}
        ' Enqueuing is the only step taken, so the manager must pick up queued tasks by itself.
        mgr.QueuedTasks.Enqueue(cmd)

        ' Twenty seconds bounds the wait; False here means no report was posted in that time.
        Assert.True(done.WaitOne(20000))
        ' Single checks that the ACC server ran exactly one command, and Same checks that it is
        ' the queued instance itself.
        Assert.Same(cmd, Assert.Single(acc.Executed))
        Assert.Empty(conv.Executed)
        Assert.Equal("done", CType(Assert.Single(report.ListenerItems), CommListenerItem).Message)
        Assert.Equal(CommServerActivityType_e.ACCCommunication, report.TransmissionType)
    End Sub

    <Fact>
    Public Sub AutoSyncTaskFiresAtItsIntervalNotBefore()
        ' Start at midnight with SyncIntervalFactor 60, so the interval is IntervalValue minutes.
        While Now.TimeOfDay.TotalMinutes < 2
            ' Waits out minutes 0 and 1 of the day, where the minute-based intervals below would
            ' be zero or one.
            Thread.Sleep(1000)
        End While
        Dim fired As New List(Of Integer)
        Do
            fired.Clear()
            ' Whole minutes since midnight, which with a 12:00 AM start is how long the tasks have
            ' run; for example, 10:37 gives 637.
            Dim minute As Integer = CInt(Int(Now.TimeOfDay.TotalMinutes))
            ' A new manager on each attempt, so no task state carries over from a discarded try.
            Dim mgr As New TaskManager(Nothing) With {.SyncIntervalFactor = 60}
            AddHandler mgr.PerformTask, Sub(s, t) fired.Add(t.IntervalValue)
            ' An interval equal to minute is due now, while minute + 1 is one minute early; at 637
            ' the tasks get intervals 637 and 638.
            For Each interval As Integer In {minute, minute + 1}
                mgr.SystemTasks.Add(New AutoSyncTask With {.Parent = mgr, .StartTime = "12:00 AM", .IntervalType = IntervalType.ByMinute, .IntervalValue = interval})
            Next
            ' CheckStatus raises PerformTask for due tasks before it returns, since fired is read
            ' straight after it.
            mgr.CheckStatus()
            ' If the clock crossed into the next minute during the check, the outcome is
            ' ambiguous, so the attempt is thrown away and repeated.
            If CInt(Int(Now.TimeOfDay.TotalMinutes)) = minute Then
                ' Only the task whose interval equals the elapsed minutes fired: {637}, not 638.
                Assert.Equal(New Integer() {minute}, fired.ToArray())
                Exit Do
            End If
        Loop
    End Sub

    <Fact>
    Public Sub CustomSyncGridIsMadeWithItsHeadersLeftAligned()
        ' No data is bound, so the header alignment must already be set when the control is built.
        Using c As New ctlCustomSynchMGR
            Dim grid = CType(c.GridObject, Infragistics.Win.UltraWinGrid.UltraGrid)
            Assert.Equal(Infragistics.Win.HAlign.Left, grid.DisplayLayout.Override.HeaderAppearance.TextHAlign)
        End Using
    End Sub

    <Fact>
    Public Sub CustomSyncGridLaysOutItsColumnsByTheItemsPropertyNames()
        ' With a grid 677 wide, the FilePath width would be CInt(677 * 0.35) = CInt(236.95) = 237;
        ' the check uses the grid's own width.
        Using c As New ctlCustomSynchMGR With {.Width = 677}
            Dim mgr As New CustomSynchMGR
            mgr.Add(New CustomSynchMGRItem With {.DBName = "IMSData", .FilePath = "IMSData.mdf"})
            ' Setting SyncMGR binds the items, and the band's columns take the names of
            ' CustomSynchMGRItem's properties.
            c.SyncMGR = mgr
            Dim grid = CType(c.GridObject, Infragistics.Win.UltraWinGrid.UltraGrid)
            With grid.DisplayLayout.Bands(0)
                ' Positions are fixed by column name: DBName is second (index 1) and Status fifth
                ' (index 4).
                Assert.Equal(1, .Columns("DBName").Header.VisiblePosition)
                Assert.Equal(4, .Columns("Status").Header.VisiblePosition)
                Assert.Equal(CInt(grid.Width * 0.35), .Columns("FilePath").Width)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub GetStringGivesTheTextOfAKnownKeyAndAnUnknownKeyBack()
        Dim dt As New DataTable
        ' The four columns the string hash is filled from: resource name, ID, original text and
        ' the translated value.
        dt.Columns.Add("ResourceName") : dt.Columns.Add("ResourceID", GetType(Integer))
        dt.Columns.Add("OriginalString") : dt.Columns.Add("StringValue")
        ' The text ends with a space, and GetString is expected to return it trimmed: "Known text
        ' " comes back as "Known text".
        dt.Rows.Add("TEST_KNOWN_1", 1, "Known text ", "Known text ")
        ' The hash is a process-wide singleton, so this entry stays visible to every later test.
        Singleton.SharedStringHash.Instance.PopulateStringHash(dt)
        ' PopulateStringHash also caches the table as Languages.bin beside the running program.
        IO.File.Delete(IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location) & "\Languages.bin")

        Assert.Equal("Known text", I18n.GetString("TEST_KNOWN_1"))
        ' An unknown key comes back unchanged, not as an empty string or an error.
        Assert.Equal("TEST_UNKNOWN_2", I18n.GetString("TEST_UNKNOWN_2"))
    End Sub

    <Fact>
    Public Sub TranslatedTextFromTheDatabaseIsShownInTheActiveLanguage()
        Dim hash = Singleton.SharedStringHash.Instance
        Dim dt As New DataTable
        dt.Columns.Add("ResourceName") : dt.Columns.Add("ResourceID", GetType(Integer))
        dt.Columns.Add("OriginalString") : dt.Columns.Add("StringValue")
        dt.Rows.Add("TEST_TRANSLATED_3", 3, "Day", "Día")
        ' ActiveLanguage is singleton state, so it is saved here and restored in Finally even when
        ' an assertion fails.
        Dim oldLang = hash.ActiveLanguage
        Try
            ' The language is set before the table is loaded, and the lookup below must return the
            ' StringValue column.
            hash.ActiveLanguage = ITranslation.translationLanguage.spanish
            hash.PopulateStringHash(dt)
            IO.File.Delete(IO.Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location) & "\Languages.bin")
            Assert.Equal("Día", hash.GetValueFromHash("TEST_TRANSLATED_3"))
        Finally
            hash.ActiveLanguage = oldLang
        End Try
        ' With the old language back, the same key gives the original "Day", so the hash holds
        ' both texts and picks one when read.
        Assert.Equal("Day", hash.GetValueFromHash("TEST_TRANSLATED_3"))
    End Sub

    <Fact>
    Public Sub PickingADayInTheCommHistoryPickerLoadsThatDay()
        Using f As New frmComHistory
            ' The worker, the picker and the current date are private members reached by
            ' reflection, so these names must match the form's members exactly.
            Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            Dim worker = CType(GetType(frmComHistory).GetProperty("_loadWorker", flags).GetValue(f), ComponentModel.BackgroundWorker)
            Dim picker = CType(GetType(frmComHistory).GetProperty("DateTimePicker1", flags).GetValue(f), DateTimePicker)
            ' A date other than today, so the picker's value really changes and its handler runs.
            picker.Value = Today.AddDays(-3)
            ' The load runs on the BackgroundWorker, so it must still be busy right after the
            ' change.
            Assert.True(worker.IsBusy)
            Assert.Equal(Today.AddDays(-3), CDate(GetType(frmComHistory).GetField("_currentDate", flags).GetValue(f)))
            Assert.Equal(Today.AddDays(-3), picker.Value.Date)
            ' Pumps messages for up to 20 seconds so that the worker can finish before the form is
            ' disposed.
            Dim until As Date = Now.AddSeconds(20)
            While worker.IsBusy AndAlso Now < until
                Application.DoEvents()
            End While
        End Using
    End Sub

    <Fact>
    Public Sub SelectedCommReportsAreAllPrintedWithTheirItemsThoughOnlyOneWasClicked()
        ' The connection string is static state, saved here and restored in Finally.
        Dim oldConn As String = ApplicationFeaturesManager.CurrentConnectionString
        ' A server process used only by this test, which ends when the Using block is disposed.
        Using srv As New SqlServerStandIn
            Try
                ' Connects to master first, because the CommHistory database does not exist yet.
                ApplicationFeaturesManager.InitSQLConnectionString(ApplicationFeaturesManager.GetConnString(srv.ServerName, "master"))
                Using cn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    cn.Open()
                    Call New SqlCommand("CREATE DATABASE [CommHistory]", cn).ExecuteNonQuery()
                End Using
                ' From here on, the shared connection string points at the new CommHistory
                ' database, which the form reads through.
                ApplicationFeaturesManager.InitSQLConnectionString(ApplicationFeaturesManager.GetConnString(srv.ServerName, "CommHistory"))
                ' two reports of today, each with one listener item and its summary
                Using cn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    cn.Open()
                    ' Empty tables for reports, their listener items, failure items and simple
                    ' summaries, keyed by IDENTITY IDs.
                    For Each sql As String In {
                        "CREATE TABLE [dbo].[CommReports] ([ID] int IDENTITY(1,1) NOT NULL, [ReportDate] datetime NULL, [ReportTime] datetime NULL, [Description] nvarchar(255) NULL, [TransmissionType] int NULL, CONSTRAINT [PK_CommReports] PRIMARY KEY ([ID]))",
                        "CREATE TABLE [dbo].[CommListenerItems] ([ID] int IDENTITY(1,1) NOT NULL, [LocalID] int NULL, [CommReportID] int NULL, [CommMSGType] int NULL, [ItemTime] datetime NULL, [SiteID] int NULL, [ControllerID] int NULL, [SiteName] nvarchar(150) NULL, [ControllerName] nvarchar(150) NULL, [ItemText] nvarchar(1000) NULL, [Indentation] int NULL, CONSTRAINT [PK_CommListenerItems] PRIMARY KEY ([ID]))",
                        "CREATE TABLE [dbo].[CommFailureItems] ([ID] int IDENTITY(1,1) NOT NULL, [LocalID] int NULL, [CommReportID] int NULL, [ItemTime] datetime NULL, [Command] nvarchar(255) NULL, [RootCommand] nvarchar(255) NULL, [SiteID] int NULL, [ControllerID] int NULL, [SiteName] nvarchar(150) NULL, [ControllerName] nvarchar(150) NULL, CONSTRAINT [PK_CommFailureItems] PRIMARY KEY ([ID]))",
                        "CREATE TABLE [dbo].[CommSimpleSummaries] ([ID] int IDENTITY(1,1) NOT NULL, [CommReportID] int NULL, [IsAutoSync] bit NULL, [MainCommand] nvarchar(255) NULL, [TotalFailures] int NULL, CONSTRAINT [PK_CommSimpleSummaries] PRIMARY KEY ([ID]))"}
                        Call New SqlCommand(sql, cn).ExecuteNonQuery()
                    Next
                    ' Both child inserts use r as CommReportID, relying on the new table's
                    ' identity IDs being 1 and 2 in insert order.
                    For r As Integer = 1 To 2
                        Dim cmd As New SqlCommand("INSERT INTO CommReports (ReportDate, ReportTime, Description, TransmissionType) VALUES (@d, @t, @c, 0);" &
                            "INSERT INTO CommListenerItems (LocalID, CommReportID, CommMSGType, ItemTime, SiteID, ControllerID, SiteName, ControllerName, ItemText, Indentation) VALUES (1, " & r & ", 0, @t, 1, 1, 'Site', 'Controller', @i, 0);" &
                            "INSERT INTO CommSimpleSummaries (CommReportID, IsAutoSync, MainCommand, TotalFailures) VALUES (" & r & ", 0, @c, 0)", cn)
                        cmd.Parameters.AddWithValue("@d", Today)
                        ' Report r is timed at 8 + r hours today, so report 1 is at 09:00 and
                        ' report 2 at 10:00.
                        cmd.Parameters.AddWithValue("@t", Today.AddHours(8 + r))
                        cmd.Parameters.AddWithValue("@c", "Command " & r)
                        cmd.Parameters.AddWithValue("@i", "Item of report " & r)
                        cmd.ExecuteNonQuery()
                    Next
                End Using

                Using f As New frmComHistory
                    Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                    ' Loads today's reports through the form's own private query, then fills the
                    ' list with them.
                    Dim rpts As Object = GetType(frmComHistory).GetMethod("GetCommReportsForDate", flags).Invoke(f, New Object() {Today})
                    GetType(frmComHistory).GetMethod("InitializeFromDB", flags).Invoke(f, New Object() {rpts})
                    Dim history = CType(GetType(frmComHistory).GetProperty("lvwHistory", flags).GetValue(f), ListView)
                    ' Reading Handle makes the ListView's window exist before any item is
                    ' selected.
                    Dim handle As IntPtr = history.Handle
                    ' the first is clicked (and shown), the second only added to the selection
                    history.Items(0).Selected = True
                    history.Items(1).Selected = True
                    ' GetSelectedReports gathers every selected report into one
                    ' CommTransmissionReport, not only the clicked one.
                    Dim spanning = CType(GetType(frmComHistory).GetMethod("GetSelectedReports", flags).Invoke(f, Nothing), CommTransmissionReport)
                    Dim messages As List(Of String) = spanning.ListenerItems.Cast(Of CommListenerItem).Select(Function(li) li.Message).ToList()
                    Assert.Contains("Item of report 1", messages)
                    Assert.Contains("Item of report 2", messages)
                    ' The second report's items are preceded by a begin marker that names its
                    ' MainCommand from CommSimpleSummaries.
                    Assert.Contains("<<< BEGIN COMMAND : (Command 2) >>>", messages)
                End Using
            Finally
                ' Restores the connection string before the server process is disposed.
                ApplicationFeaturesManager.InitSQLConnectionString(oldConn)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CommFailureNamesItsCommandInTheListAndInThePrintedReport()
        ' A failure posted with no message of its own names the command it was part of.
        Dim root As New CommAction With {.Action = CommActionType_e.ControllerRetrieveAll}
        ' The transmitted command is a comm check inside a retrieve-all root, so the expected
        ' message shows which of the two it names.
        Dim err As New GenericCommError With {.TransmittedCommand = New CommAction With {.Action = CommActionType_e.ControllerComCheck}, .RootCommand = root}
        Dim cfi As CommFailureItem = err.AsCommFailureItem()
        Assert.Equal(root.ToString, cfi.Message)

        ' The printed report heads the failures with their title row, then a blank row.
        Dim mgr As New CommunicationManager(New FakeServer, New FakeServer, Nothing)
        mgr.LastCommReport.CommFailures.Add(cfi)
        Using listener As New ctlListener
            listener.ComMGR = mgr
            ' GetDataSource builds the print rows: the title, a blank row, then the single
            ' failure, for three rows in all.
            Dim rows As IList = listener.GetDataSource()
            Assert.Equal(3, rows.Count)
            ' The title is looked up with the same key, so the check holds whatever language is
            ' active.
            Assert.Equal(I18n.GetString("CTLL_COMMFAI_274"), CType(rows(0), CommListenerPrintItem).Message)
            Assert.Equal("", CType(rows(1), CommListenerPrintItem).Message)
        End Using
    End Sub

    <Fact>
    Public Sub HideFormHidesAWindowThatAScheduledSyncPutsAside()
        Using f As New Form
            ' The form is shown first so that HideForm has a visible window to act on.
            f.Show()
            CommunicationManager.HideForm(f)
            ' Pumps messages once, in case the hide takes effect through a posted message rather
            ' than at once.
            Application.DoEvents()
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub GetConnStringBuildsTheConnectionFromTheServerSetting()
        ' The server setting in host,port form goes into DataSource unchanged.
        Dim b As New SqlConnectionStringBuilder(ApplicationFeaturesManager.GetConnString("127.0.0.1,14330", "IMSData"))
        Assert.Equal("127.0.0.1,14330", b.DataSource)
        Assert.Equal("IMSData", b.InitialCatalog)
        ' Multiple active result sets are on, and SQL logins are used instead of integrated
        ' security.
        Assert.True(b.MultipleActiveResultSets)
        Assert.False(b.IntegratedSecurity)
    End Sub

    <Fact>
    Public Sub ConnectionStringsTakeTheLoginFromItsSettingAndSSPIOnesCarryNone()
        ' With the default setting, the login is sa.
        Assert.Equal("sa", New SqlConnectionStringBuilder(ApplicationFeaturesManager.GetConnString("127.0.0.1,14330", "IMSData")).UserID)
        ' SAPASS is a shared setting, so it is saved and put back for the other tests.
        Dim oldPass As String = ApplicationFeaturesManager.SAPASS
        Try
            ApplicationFeaturesManager.SAPASS = "Other1"
            Assert.Equal("Other1", New SqlConnectionStringBuilder(ApplicationFeaturesManager.GetConnString("127.0.0.1,14330", "IMSData")).Password)
            ' ConvertConnString turns an SSPI string into one that carries the SA password.
            Assert.Equal("Other1", New SqlConnectionStringBuilder(ApplicationFeaturesManager.ConvertConnString("Data Source=127.0.0.1,14330;Integrated Security=SSPI")).Password)
        Finally
            ApplicationFeaturesManager.SAPASS = oldPass
        End Try
        ' With the third argument True, the builder carries no password.
        Assert.Equal("", ApplicationFeaturesManager.GetSQLConnStringBuilder("127.0.0.1,14330", "IMSData", True).Password)
    End Sub

End Class
