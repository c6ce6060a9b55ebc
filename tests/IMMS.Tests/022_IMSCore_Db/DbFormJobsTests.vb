Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DraraRen.GlobalUtility
Imports GenericCommManager.mdlApplicationFeatures
Imports IMSCore
Imports IMSCore.CoreFramework
Imports Xunit

' The database screens' jobs (backup and restore, drop and detach, archive), driven as the user
' drives them, against the SQL Server stand-in.
<Collection("IMSCore database")>
Public Class DbFormJobsTests

    ''' <summary>
    ''' xUnit hands this object to the constructor; every test in the "IMSCore database" collection
    ''' gets it and works on its server, data folder and main database.
    ''' </summary>
    Private ReadOnly _j As DbJobs

    Public Sub New(ByVal j As DbJobs)
        _j = j
    End Sub

    Private Shared Function Ctl(ByVal o As Object, ByVal name As String) As Object
        ' Controls and the worker are read as properties by name, public or not; a name with no
        ' matching property gives Nothing and GetValue then throws.
        Return o.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
    End Function

    Private Shared Sub Pump(ByVal done As Func(Of Boolean))
        ' Pump keeps the message loop turning so form and worker events get through, returning
        ' once done() is true or after 30 seconds; it never fails on its own, so a timeout shows
        ' up in the assertions that follow.
        Dim until As Date = Now.AddSeconds(30)
        While Not done() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ' Answers every message box the screen puts up while it runs, as the user would.
    Private Shared Function Answering(ByVal r As DialogResult) As Timer
        ' A Windows Forms timer ticks on the UI thread, so it still fires while a modal dialog
        ' runs its own loop; each tick, every 100 ms, sets the result on every modal form open
        ' then.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ' OpenForms is copied first so the loop never walks the live
                               ' collection as dialogs close.
                               For Each o As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If o.Modal Then o.DialogResult = r
                               Next
                           End Sub
        t.Start()
        ' The caller must Stop the timer, or it goes on answering every later dialog with the same
        ' result.
        Return t
    End Function

    ' A database with one table and row, its files in the program's Data folder.
    Private Function SmallDb(ByVal name As String) As String
        ' The files are named after the database inside the shared data folder, so other tests can
        ' find the .mdf and .ldf by name alone.
        Dim f As String = _j.DataDir & "\" & name
        _j.Scalar("master", "CREATE DATABASE [" & name & "] ON PRIMARY (NAME = [" & name & "], FILENAME = '" & f & ".mdf') LOG ON (NAME = [" & name & "_Log], FILENAME = '" & f & ".ldf')")
        ' This runs inside the new database and leaves a single row, "kept", that later reads
        ' check.
        _j.Scalar(name, "CREATE TABLE Notes (NoteID int IDENTITY(1,1) NOT NULL, Note nvarchar(50) NULL); INSERT INTO Notes (Note) VALUES ('kept')")
        Return name
    End Function

    <Fact>
    Public Sub BackupWrittenToABakFileIsRestoredByTheRestoreScreen()
        ' Six hex characters of a fresh Guid give each run its own database name, so nothing left
        ' over from another run clashes with it.
        Dim db As String = SmallDb("Bak" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Dim bak As String = Path.Combine(_j.DataDir, db & ".bak")
        _j.Use(db).Dispose()
        Dim done As Boolean
        Dim w As New BackupDBBackgroundWorker(Nothing, bak, db, 0, False)
        ' The worker only reports through WorkCompleted, so the flag set here is what Pump waits
        ' on.
        AddHandler w.WorkCompleted, Sub(s) done = True
        w.Start()
        Pump(Function() done)
        Assert.True(File.Exists(bak))

        Dim smo As New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName)
        ' The database is dropped before the restore, so the row can only come back from the .bak
        ' file.
        smo.DropDB(db)
        Dim f As New frmRestoreDB
        f.Init(New IMMSSystem, New ImmsSettings With {.SQLServerName = _j.Srv.ServerName}, bak, 0)
        f.Show()
        Pump(Function() f.RestoreCompleted)
        Try
            Assert.True(f.RestoreSucceeded)
            ' The row is read straight from the server, so it proves the restored data rather than
            ' the screen's own report.
            Assert.Equal("kept", CStr(_j.Scalar(db, "SELECT Note FROM Notes")))
        Finally
            smo.DropDB(db)
            File.Delete(bak)
        End Try
    End Sub

    ' A data file left in the Data folder without its log file: the server refuses to create a
    ' database over it, so the new database is not made and the open one stays open.
    <Fact>
    Public Sub NewDatabaseThatIsNotCreatedIsNotOpenedAndOkCanBePressedAgain()
        Dim name As String = "New" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim mdf As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & name & ".mdf"
        Directory.CreateDirectory(Path.GetDirectoryName(mdf))
        ' An empty file is enough to occupy the data file name the new database would use.
        File.WriteAllText(mdf, "")
        Dim f As New frmNewDatabase
        Try
            Dim reloaded As Boolean
            AddHandler f.ReloadFromNewDB, Sub() reloaded = True
            f.Init(New IMMSSystem, New ImmsSettings With {.SQLServerName = _j.Srv.ServerName, .ActiveDatabaseName = _j.DbName})
            f.Show()
            ' The active database is read with the screen already up, so the check below compares
            ' against what was open just before OK.
            Dim open As String = ApplicationFeaturesManager.ActiveDatabase
            CType(Ctl(f, "txtNewDatabase"), TextBox).Text = name
            Dim ok As Button = CType(Ctl(f, "btnOK"), Button)
            ok.PerformClick()
            Dim worker As System.ComponentModel.BackgroundWorker = CType(Ctl(f, "_worker"), System.ComponentModel.BackgroundWorker)
            ' OK hands the work to the screen's worker; the checks run only once that worker has
            ' stopped.
            Pump(Function() Not worker.IsBusy)

            Assert.False(New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName).DatabaseExists(name))
            Assert.False(reloaded)
            Assert.True(ok.Enabled)
            Assert.Equal(open, ApplicationFeaturesManager.ActiveDatabase)
        Finally
            f.Close()
            ' The stray .mdf is removed in Finally even when an assertion fails.
            File.Delete(mdf)
        End Try
    End Sub

    ' The copy runs on the screen's worker, so the progress bar keeps moving while it runs (here
    ' a copy that takes a while, as a large database's does), and the screen closes on the copy.
    <Fact>
    Public Sub SaveAsCopiesWhileItsProgressBarMovesAndClosesOnTheCopy()
        Dim copy As String = "SaveAs" & Guid.NewGuid().ToString("N").Substring(0, 6)
        _j.Use(_j.DbName).Dispose()
        Dim sys As New IMMSSystem
        Dim f As New frmSaveAs
        Dim bar As BellaNia.ctlProgressBar = CType(Ctl(f, "CtlProgressBar1"), BellaNia.ctlProgressBar)
        Dim moved As Double
        AddHandler sys.SavedAs, Sub(s, o, n)
                                    Threading.Thread.Sleep(800)
                                    ' The handler holds the copy for 800 ms before reading the
                                    ' bar, so a value above zero shows the bar moved while the
                                    ' copy was still running.
                                    moved = bar.Percentage
                                End Sub
        Try
            f.Init(sys, False, New ImmsSettings With {.SQLServerName = _j.Srv.ServerName, .ActiveDatabaseName = _j.DbName})
            f.Show()
            CType(Ctl(f, "txtNewDatabase"), TextBox).Text = copy
            CType(Ctl(f, "btnOK"), Button).PerformClick()
            Dim worker As System.ComponentModel.BackgroundWorker = CType(Ctl(f, "_worker"), System.ComponentModel.BackgroundWorker)
            Pump(Function() Not worker.IsBusy)

            Assert.True(moved > 0)
            Assert.False(f.Visible)
            Assert.Equal(copy, f.DatabaseName)
            Assert.True(New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName).DatabaseExists(copy))
        Finally
            f.Dispose()
            ' This runs before the copy is dropped; DropDB then removes it from the server.
            _j.Use(_j.DbName).Dispose()
            Call New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName).DropDB(copy)
        End Try
    End Sub

    <Fact>
    Public Sub MoreOptionsDropsOneDatabaseAndDetachesAnotherButNotTheActiveOne()
        Dim f As New frmDBMoreOptions
        Dim drop As String = SmallDb("Drop" & Guid.NewGuid().ToString("N").Substring(0, 6))
        Dim detach As String = SmallDb("Detach" & Guid.NewGuid().ToString("N").Substring(0, 6))
        ' The .mdf path marks the collection's main database as the active one, which the screen
        ' then selects in its tree.
        f.Init(New IMMSSystem, New ImmsSettings With {.ActiveDatabasePath = Path.Combine(_j.DataDir, _j.DbName & ".mdf")})
        f.Show()
        Dim tree As TreeView = CType(Ctl(f, "tvwDBList"), TreeView)
        Assert.Equal(_j.DbName, tree.SelectedNode.Text)
        ' Yes answers each confirmation the delete and detach buttons put up.
        Dim t As Timer = Answering(DialogResult.Yes)
        For Each n As TreeNode In tree.Nodes
            If n.Text = drop Then tree.SelectedNode = n
        Next
        CType(Ctl(f, "btnDelete"), Button).PerformClick()
        For Each n As TreeNode In tree.Nodes
            If n.Text = detach Then tree.SelectedNode = n
        Next
        CType(Ctl(f, "btnDetach"), Button).PerformClick()
        ' Delete is pressed again with the node left selected after the detach; the active
        ' database must come through this press still on the server.
        CType(Ctl(f, "btnDelete"), Button).PerformClick()
        t.Stop()
        f.Close()

        Dim smo As New SQLMOTools.SQLSMOFramework(_j.Srv.ServerName)
        Assert.False(smo.DatabaseExists(drop))
        Assert.False(File.Exists(Path.Combine(_j.DataDir, drop & ".mdf")))
        Assert.False(smo.DatabaseExists(detach))
        ' Detaching leaves the files on disk, unlike dropping, so the .mdf is still there and the
        ' test deletes both files itself.
        Assert.True(File.Exists(Path.Combine(_j.DataDir, detach & ".mdf")))
        Assert.True(smo.DatabaseExists(_j.DbName))
        File.Delete(Path.Combine(_j.DataDir, detach & ".mdf"))
        File.Delete(Path.Combine(_j.DataDir, detach & ".ldf"))
    End Sub

    ' Half a month reaches back about 15 days, so an alarm three weeks old is purged too.
    <Theory>
    <InlineData("12", 730)>
    <InlineData("0.5", 21)>
    Public Sub ArchivePurgesAlarmsOlderThanTheChosenAge(ByVal age As String, ByVal daysOld As Integer)
        ' Alarm 1 is daysOld days old and alarm 2 is stamped now: 730 days lies beyond 12 months,
        ' and 21 days beyond the half month's roughly 15.
        _j.Scalar(_j.DbName, "DELETE FROM Alarms; INSERT INTO Alarms (LocalID, StartTime) VALUES (1, '" & Format(Now.AddDays(-daysOld), "yyyy-MM-dd HH:mm:ss") & "'); INSERT INTO Alarms (LocalID, StartTime) VALUES (2, '" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "')")
        Dim f As New frmDataBaseArchival(New IMMSSystem)
        f.Show()
        CType(Ctl(f, "radAge"), RadioButton).Checked = True
        CType(Ctl(f, "cboAge"), ComboBox).Text = age
        CType(Ctl(f, "chkAlarms"), CheckBox).Checked = True
        Dim t As Timer = Answering(DialogResult.OK)
        ' Only while the backup-first box is unchecked does the timer answer with OK; it is
        ' stopped before Archive is pressed.
        CType(Ctl(f, "chkBackupFirst"), CheckBox).Checked = False
        t.Stop()
        CType(Ctl(f, "btnArchive"), Button).PerformClick()
        Dim worker As System.ComponentModel.BackgroundWorker = CType(Ctl(f, "_worker"), System.ComponentModel.BackgroundWorker)
        Pump(Function() Not worker.IsBusy)
        f.Close()
        ' A sum of 2 means alarm 1 was purged and alarm 2 kept; a sum of 3 would mean nothing was
        ' purged.
        Assert.Equal(2, CInt(_j.Scalar(_j.DbName, "SELECT SUM(LocalID) FROM Alarms")))
    End Sub
End Class
