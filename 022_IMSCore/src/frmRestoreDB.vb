' Restores a SQL Server database from a backup file as soon as the form is shown, then closes.
' Init must run first: it stores the backup path and the shared system and settings objects, and
' builds the SMO helper for the configured server. The Shown handler calls RestoreDB and records
' the outcome in RestoreSucceeded. RestoreDB reads the backup's file list, restores through the
' SMO helper, and on success points the system and settings at a data file under the common
' application data folder. Its Finally block rebuilds the application connection string for either
' the restored or the previous database and raises WorkCompleted with that outcome.
Imports L337Toolkit
Imports Microsoft.Win32.Registry
Imports System.IO
Imports DraraRen.GlobalUtility

Public Class frmRestoreDB

#Region "Common Members"

    ''' <summary>
    ''' Every Catch in this form reports through this handler, which is tagged with the form name.
    ''' </summary>
    Private exHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("frmRestoreDB")
    ''' <summary>
    ''' Holds the backup path from Init until RestoreDB overwrites it with the relocated data file
    ''' path.
    ''' </summary>
    Private mFilePath As String
    Private mboolCompleted As Boolean
    Private _resSys As CoreFramework.IMMSSystem
    Private _settings As ImmsSettings
    Private WithEvents _tmr As New Timer
    ''' <summary>
    ''' Created in Init, so if Init has not run, RestoreDB's restore call fails and its inner Catch
    ''' reports the error.
    ''' </summary>
    Private m_sqlSmco As SQLMOTools.SQLSMOFramework
    Private _restoreSucceeded As Boolean
    Public Event Cancelled(ByVal sender As Object)
    Private m_RestoreCompleted As Boolean
    ''' <summary>
    ''' Raised from RestoreDB's Finally, with loadDB True only when the restore reported success.
    ''' </summary>
    Public Event WorkCompleted(ByVal sender As Object, ByVal loadDB As Boolean)

#End Region

#Region "New Project Common Code"

    ''' <summary>
    ''' The Shown handler sets this True even after a failed restore, so callers read
    ''' RestoreSucceeded for the outcome.
    ''' </summary>
    Public Property RestoreCompleted() As Boolean
        Get
            Return m_RestoreCompleted
        End Get
        Set(ByVal value As Boolean)
            m_RestoreCompleted = value
        End Set
    End Property

    Public Property RestoreSucceeded() As Boolean
        Get
            Return _restoreSucceeded
        End Get
        Set(ByVal value As Boolean)
            _restoreSucceeded = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Me.Close()

    End Sub

    'Let the caller pass the settings object ByRef so that tiers share the same settings object
    Public Sub Init(ByVal sys As CoreFramework.IMMSSystem, ByRef settingsObj As ImmsSettings, ByVal filePath As String, ByVal inc As Integer)

        mFilePath = filePath
        _resSys = sys
        _settings = settingsObj
        m_sqlSmco = New SQLMOTools.SQLSMOFramework(settingsObj.SQLServerName)


        Try
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try
    End Sub

    Public Property Completed() As Boolean
        Get
            Return mboolCompleted
        End Get
        Set(ByVal value As Boolean)
            mboolCompleted = value
        End Set
    End Property

    Private Sub _tmr_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _tmr.Tick


        Try

        Catch ex As Exception
            exHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' DoEvents lets the progress message paint before the restore blocks the UI thread. Passing OK
    ''' selects a branch that restores, and the form closes in Finally whatever happens.
    ''' </summary>
    Private Sub frmRestoreDB_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            CtlProgressBar1.Message = GenericCommManager.I18n.GetString("FRMR_RESTORI_1946")
            Application.DoEvents()

            If RestoreDB(mFilePath, DialogResult.OK) Then
                RestoreSucceeded = True
            Else
                RestoreSucceeded = False


            End If

        Catch ex As Exception

            exHandler.HandleException(ex, True)
        Finally
            ''Closing Dialog 
            RestoreCompleted = True
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns restoreFlag, which becomes True only when RestoreDataBaseNew returns True; an empty
    ''' path, an empty file list or Cancel leaves it False.
    ''' </summary>
    Private Function RestoreDB(ByVal filepath As String, ByVal overwriteResult As DialogResult) As Boolean
        Dim dbRestored As Boolean
        Dim fileN As String
        Dim fileL As String
        Dim fileP As String
        Dim restoreFlag As Boolean
        ' Captured before the restore so that Finally can point the connection string back at this
        ' database on failure.
        Dim ModelDB As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.ActiveDatabase
        Dim ds As String = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.DataSource

        Try
            ' The connection is moved to master before the restore, so it is not left on the
            ' active database.
            Using conn As New SqlClient.SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

                Try
                    conn.Open()
                Catch
                    Throw
                Finally
                End Try
                ' If Open fails, the outer Catch reports it, and the
                ' Finally block then falls back to the previous database.
                conn.ChangeDatabase("master")
                Try
                    If filepath.Length > 0 Then
                        Dim LogicalCounter As Integer
                        Dim LogName1 As String
                        Dim LogName2 As String
                        Dim PhysicalName1 As String
                        Dim PhysicalName2 As String
                        ' Only the first two rows are read, and any further rows are ignored. For
                        ' example, rows ("Stock", C:\X\Stock.mdf) and ("Stock_log",
                        ' C:\X\Stock_log.ldf) give fileN = "Stock", LogName2 = "Stock" and
                        ' LogName1 = "Stock_log". With a single row, LogName1 stays Nothing.
                        Dim dt As DataTable = IMMSSQLDBAccess.IMMSSQL2005DBAccess.RestoreFileList(filepath, ds)

                        PhysicalName1 = ""

                        For Each drest As DataRow In dt.Rows
                            If LogicalCounter = 0 Then
                                LogName2 = drest("LogicalName")
                                PhysicalName1 = drest("PhysicalName")
                                PhysicalName2 = PhysicalName1
                                fileN = Path.GetFileNameWithoutExtension(PhysicalName1)
                            ElseIf LogicalCounter = 1 Then
                                LogName1 = drest("LogicalName")
                                PhysicalName2 = drest("PhysicalName")
                            End If
                            LogicalCounter += 1
                        Next

                        ' An empty file list leaves PhysicalName1 as "", so no restore runs and
                        ' Finally falls back to ModelDB.
                        If PhysicalName1.Length = 0 Then
                            'Nothing to do - break out
                            restoreFlag = False
                        Else
                            ''replace with path embedded into current connection string
                            PhysicalName1 = GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\" & Path.GetFileName(PhysicalName1)

                            ' PhysicalName1 now keeps only the original file name under the Data
                            ' subfolder, so C:\X\Stock.mdf becomes the common folder's
                            ' Data\Stock.mdf. ActiveDatabaseName taken from it then equals fileN.
                            Me.mFilePath = PhysicalName1

                            ' Yes, OK and No run the same restore with the backup path, fileN and
                            ' the first and second logical names. Cancel does nothing.
                            Select Case overwriteResult
                                Case DialogResult.Yes, DialogResult.OK
                                    'extract logical and physical name
                                    'pass them to scouring
                                    If Me.m_sqlSmco.RestoreDataBaseNew(filepath, fileN, LogName2, LogName1) Then
                                        _resSys.DatabasePath = PhysicalName1
                                        _settings.ActiveDatabasePath = PhysicalName1
                                        _settings.ActiveDatabaseName = Path.GetFileNameWithoutExtension(PhysicalName1)
                                        dbRestored = True
                                        restoreFlag = True
                                    End If
                                Case DialogResult.No
                                    If Me.m_sqlSmco.RestoreDataBaseNew(filepath, fileN, LogName2, LogName1) Then
                                        _resSys.DatabasePath = PhysicalName1
                                        _settings.ActiveDatabasePath = PhysicalName1
                                        _settings.ActiveDatabaseName = Path.GetFileNameWithoutExtension(PhysicalName1)
                                        dbRestored = True
                                        restoreFlag = True
                                    End If
                                Case DialogResult.Cancel
                            End Select
                        End If
                    End If
                Catch exp As Exception
                    ' The error is reported but not rethrown, so dbRestored stays False and
                    ' Finally reconnects to ModelDB.
                    exHandler.HandleException(exp, True)

                End Try

            End Using
        Catch ex As Exception
            exHandler.HandleException(ex, True)
        Finally
            ' The empty Catch below swallows errors in this wrap-up, so the function still returns
            ' restoreFlag.
            Try

                mboolCompleted = True
                _tmr.Stop()
                CtlProgressBar1.Percentage = 0
                Me.Refresh()
                Application.DoEvents()
                btnOK.Enabled = True
                ' The connection string is rebuilt on data source ds, using fileN after a
                ' successful restore and ModelDB otherwise.
                If dbRestored Then
                    CtlProgressBar1.Message = GenericCommManager.I18n.GetString("FRMR_DATABAS_1947")
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.InitSQLConnectionString(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(ds, fileN))

                    RaiseEvent WorkCompleted(Me, True)
                Else
                    CtlProgressBar1.Message = GenericCommManager.I18n.GetString("FRMR_RESTORE_1948")
                    GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.InitSQLConnectionString(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.GetConnString(ds, ModelDB))

                    RaiseEvent WorkCompleted(Me, False)
                End If

            Catch

            End Try

        End Try

        Return restoreFlag

    End Function


#End Region

End Class
