Option Strict On
Option Explicit On

Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabControl
Imports L337Toolkit
Imports Infragistics.Win.UltraWinGrid
Imports RenvaVio
Imports Infragistics.Win
Imports System.Drawing.Printing
Imports System.IO
Imports SplashLib
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSSQLDBAccess
Imports SMGraphicObjects
Imports GenericCommManager.mdlApplicationFeatures
Imports App.Irrigation
''' <summary>
''' Main Form for IMMS Application
''' </summary>
''' <remarks></remarks>
Partial Public Class frmMainGUI
    Inherits System.Windows.Forms.Form

#Region " Class Data "

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Restores the main window size, position and state
    ''' </summary>
    ''' <param name="sender">Object that invokes event</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub RestoreWindowLayout(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Try
                If File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml") = False Then
                    'specifics for first app start no settings file present

                    Dim rect As Rectangle = Screen.PrimaryScreen.Bounds

                    Dim nScreenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
                    Dim nScreenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
                    ' Centers the window on the primary screen. For example, a 1920x1080
                    ' screen and a 1000x700 form give a location of (460, 190). If the form is
                    ' larger than the screen, the deltas are negative and the window starts
                    ' off screen. CInt rounds halves to even, so 460.5 becomes 460.
                    Dim leftDelta As Integer = nScreenWidth - Me.Width
                    Dim heightDelta As Integer = nScreenHeight - Me.Height

                    'Set location to screen center
                    My.Settings.MainFormLocation = New Point(CInt(leftDelta / 2), CInt(heightDelta / 2))
                    'set size
                    My.Settings.MainFormSize = New Size(Me.Width, Me.Height)
                    'set state
                    My.Settings.MainFormState = FormWindowState.Normal

                End If
            Catch ex As Exception
                ' A failure while writing first-start defaults is reported, but restoration
                ' continues with whatever values the stored settings hold.
                _exceptionHandler.HandleException(ex, True)
            End Try

            ' Any stored state other than Normal, including Minimized, opens the window
            ' maximized. The saved size and location are applied only for Normal.
            If My.Settings.MainFormState = FormWindowState.Normal Then
                Me.WindowState = FormWindowState.Normal
                Me.Size = My.Settings.MainFormSize
                Me.Location = My.Settings.MainFormLocation
            Else
                Me.WindowState = FormWindowState.Maximized
            End If
            ApplicationFeaturesManager.ETSettingsColumnVisibility = My.Settings.ETSettingsColumnVisibility

            'Setup restore directory and backup directory
            'this locaion changed in v3.4
            Dim diData As New DirectoryInfo(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data")
            Dim strBak As String = diData.FullName & "\Bak"
            Dim diBak As New DirectoryInfo(strBak)
            If Not diBak.Exists Then
                ' An exception from creating the folder is ignored. Startup continues without
                ' a backup folder.
                Try
                    diBak = diData.CreateSubdirectory("Bak")
                Catch exp As Exception
                    'do nothing, folder already exists
                End Try
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        Finally
            Try
            Catch ex As Exception

            End Try

        End Try
    End Sub
#End Region


#Region " Update SQL Database "

    ''' <summary>
    ''' Attaches, creates or connects to the application database
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConfigureDatabase() As Boolean
        Dim strConString As String
        Dim strMDFName As String
        Dim dbc As DBCreation
        Dim strDB As String
        Dim strSQL As String

        Try
            strDB = ApplicationFeaturesManager.DefaultDataBaseName

            strSQL = StartupModule.GetSqlServerSetting()

            ' Only a non-empty setting replaces the server name. Otherwise SqlServerName keeps
            ' the value it already had.
            If Len(strSQL) > 0 Then
                SqlServerName = strSQL
                _settings.SQLServerName = strSQL
                ApplicationFeaturesManager.DataSource = strSQL
            End If

            ' Connects to master because the application database may not exist yet.
            strConString = ApplicationFeaturesManager.GetConnString(SqlServerName, "master")
            dbc = New DBCreation(strConString)

            Select Case dbc.DoesSQLDBExist(ApplicationFeaturesManager.DefaultDataBaseName, SqlServerName)
                ' With no server reachable, no connection string is initialized, yet the
                ' function still returns True.
                Case SQLMOTools.SMODeclarations.DBExistsEnum.ServerError
                    'Do Nothing
                Case SQLMOTools.SMODeclarations.DBExistsEnum.DoesNotExist, SQLMOTools.SMODeclarations.DBExistsEnum.DataFileExist
                    'The first part of the function checks if the IMMS database exists. Because it doesn't exist we want to see if 
                    'the mdf/ldf exist before we create a new one
                    'Check to see if the physical files exist
                    If AttachExistingDatabase(ApplicationFeaturesManager.DefaultDataBaseName) Then
                        ' A successful attach skips creating a new database.
                        Exit Select
                    End If
                    'The database is not attached. 
                    strMDFName = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data"

                    ' A new database gets one IMMSSystem record saved with SystemID 1.
                    If dbc.CreateDB(strMDFName, strDB) Then
                        strConString = ApplicationFeaturesManager.GetConnString(SqlServerName, ApplicationFeaturesManager.DefaultDataBaseName)
                        Using cn As New System.Data.SqlClient.SqlConnection(strConString)
                            ApplicationFeaturesManager.InitSQLConnectionString(strConString)
                            Dim imf As New IMMSSQL2005DBAccess
                            _Priam.SystemID = 1
                            IMMSSQL2005DBAccess.SaveIMMSObj(cn, _Priam)
                            imf = Nothing
                        End Using
                    End If
                Case SQLMOTools.SMODeclarations.DBExistsEnum.Exists
                    ' Integrated Security uses the current Windows account. Pooling lets later
                    ' connections to this database reuse physical connections.
                    strConString = "Data Source=" & SqlServerName & "; Integrated Security=SSPI; Pooling='true'; Initial Catalog=" & ApplicationFeaturesManager.DefaultDataBaseName
                    ApplicationFeaturesManager.InitSQLConnectionString(strConString)
            End Select

            ' Each of the three branches returns True. After a handled exception, the function
            ' falls through and returns the default False.
            Return True
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function
    ''' <summary>
    ''' Attaches the database files in the data folder when both exist
    ''' </summary>
    ''' <param name="strDB"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AttachExistingDatabase(ByVal strDB As String) As Boolean
        Dim strDBFileName As String
        Dim strLDFFileName As String

        Try
            strDBFileName = ApplicationFeaturesManager.CommonApplicationDataFolderPath & _
            "\Data\" & ApplicationFeaturesManager.DefaultDataBaseName & ".mdf"

            ' Both the .mdf and the .ldf must be present in the Data folder. If either one is
            ' missing, nothing is attached.
            If System.IO.File.Exists(strDBFileName) Then
                strLDFFileName = ApplicationFeaturesManager.CommonApplicationDataFolderPath & _
                "\Data\" & ApplicationFeaturesManager.DefaultDataBaseName & ".ldf"

                If System.IO.File.Exists(strLDFFileName) Then
                    ' The file names are built from DefaultDataBaseName, but the attach uses
                    ' strDB. ConfigureDatabase passes the same name, so the two match.
                    If IMMSSQL2005DBAccess.AttachDB(strDB, SqlServerName) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    'log file does not exist  
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            ' After a handled exception, the function returns the default False.
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Function
#End Region

#Region " Startup Sequence "
    ''' <summary>
    ''' The files are moved before the database is loaded because moving them detaches and
    ''' reattaches them. Loading first would find the database in its old place.
    ''' </summary>
    Private Function RunStartupSequence() As Boolean

        Try

            MoveDataFilesIfNeeded()
            LoadDatabase()

        Catch exp As Exception
            _exceptionHandler.HandleException(exp, True)
        Finally
            ' This is set in Finally, so the form counts as initialized even when the move or
            ' the load failed.
            _initializedFlag = True
        End Try

    End Function

#End Region

#Region "Move Database Files"
    'Kludge is being used to move the database files.  If these files are not moved *( Moving means attached and detatched from SQL DB) correctly to the new data folder for versions pre 3.2 then the settings file will either not be moved or it will not exist.  
    'This is a bad thing and will mean that we have not successfully moved things correctly.  For upgrades to version 3.2 and above we will need to disconnect the database.. but it must be migrated possibly....
    Private Sub MoveDataFilesIfNeeded()
        Try
            'test if settings file exists in old location handles upgrade from versions before 3.2.  These are the ones that cause problems
            If File.Exists(ApplicationFeaturesManager.StartupPath & "\Settings.xml") = True Then
                _moveDataForm.StartPosition = FormStartPosition.CenterScreen
                _moveDataForm.TopMost = True
                _moveDataForm.Show()
                'Kludge is being used to force this process when upgrading from beta release of 3.2 to final 3.2
                _tmrMover.Interval = 200
                _tmrMover.Start()
                MoveDataFiles()
                _tmrMover.Stop()
                _moveDataForm.Close()
                Exit Sub
            End If
            'FAIL POINT  this occurs when upgrading from an old install

            'test if settings file exists in new location.  If it does not then it probably did not move correctly (UAC) and 
            'if this is the case we force the move again
            If File.Exists(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Settings.xml") = False Then
                _moveDataForm.StartPosition = FormStartPosition.CenterScreen
                _moveDataForm.TopMost = True
                _moveDataForm.Show()
                'Kludge is being used to force this process when upgrading from beta release of 3.2 to final 3.2
                _tmrMover.Interval = 200
                _tmrMover.Start()
                MoveDataFiles()
                _tmrMover.Stop()
                _moveDataForm.Close()
            End If
        Catch exp As Exception
            _exceptionHandler.HandleException(exp, True)
        Finally
            ' The timer and the move form are disposed on every path, even when no move was
            ' needed. The fields still hold the disposed objects, so this routine must run at
            ' most once per form instance.
            Try
                If _tmrMover IsNot Nothing Then
                    _tmrMover.Dispose()
                End If
                If _moveDataForm IsNot Nothing Then
                    _moveDataForm.Dispose()
                End If
            Catch ex As Exception
                _exceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Sub

#End Region

#Region "Update Progress bar and Status Sub when background worker is performing movedatafiles()"
    'Cross threading issues must be handled for any thread which is not the GUI thread
    'This entire function insures that we update the GUI on the correct thread
    'Namely the GUI thread is the one that has to call functions that update the GUI
    Private Sub ShowSegmentMessage(ByVal strFeature As String)
        Try
            ' Invoke blocks this worker until the UI thread has run the call, so messages
            ' reach the form in order.
            If Me.InvokeRequired Then
                'make call to add function on proper thread
                Me.Invoke(New SetMessageCallback(AddressOf ShowSegmentMessage), New String() {strFeature})
            Else
                'enter control statement used for multithreaded programming
                'in other words... if the form is visible then update it
                If Not _moveDataForm Is Nothing Then
                    If _moveDataForm.Visible Then
                        _moveDataForm.UpdateSegment(strFeature)
                    End If
                End If
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub


    'Cross threading issues must be handled for any thread which is not the GUI thread
    'This entire function insures that we update the GUI on the correct thread
    'Namely the GUI thread is the one that has to call functions that update the GUI
    Private Sub UpdateProgress(ByVal nValue As Integer)
        Try
            If Me.InvokeRequired Then
                'make call to add function on proper thread
                Me.Invoke(New Action(Of Integer)(AddressOf UpdateProgress), New Object() {nValue})
            Else
                'enter control statement used for multithreaded programming
                'in other words... if the form is visible then update it
                If Not _moveDataForm Is Nothing Then
                    ' Progress is dropped while the move form is missing or hidden.
                    If _moveDataForm.Visible Then
                        _moveDataForm.DoProgress(nValue)

                    End If
                End If
            End If

        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region

#Region "Perform Windows Security Check"

    Private Function CheckSecurityAccess() As Boolean

        Try
            ' Before Vista, access is always granted. From Vista on, the process must be
            ' elevated. A handled exception returns the default False.
            If WindowsSecurity.IsVistaOrLater() Then
                If WindowsSecurity.IsRunningAsAdministrator() Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return True
        Catch exp As Exception
            _exceptionHandler.HandleException(exp, True)
        End Try

    End Function

#End Region

#Region " Log Writing "

    Private Sub WriteLogLine(ByVal strLine As String, ByVal sw As StreamWriter)
        Try
            ' A failed write is handled here and not rethrown, so a logging error never stops
            ' the caller.
            sw.WriteLine(strLine)
        Catch ex As Exception
            _exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

End Class
