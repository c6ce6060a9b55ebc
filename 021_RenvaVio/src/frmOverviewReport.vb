Imports System.Windows.Forms
Imports System.Data
Imports L337Toolkit
Imports IMSCore
Imports IMSCore.CoreFramework
Imports System
Imports System.Data.SqlClient

Public Class frmOverviewReport

    ''' <summary>
    ''' Replaced on every load; the previous report is disposed before a new one is created, so only
    ''' one stays alive.
    ''' </summary>
    Private rptOverview As crOverview
    Private dsOverview As dsOverview
    Private UnExpectedError As New L337Toolkit.UnexpectedExceptionHandler("frmOverviewReport")
    Private mailingSystem As IMMSSystem

    ''' <summary>
    ''' Setting this property is what loads the report; the getter only returns the stored system
    ''' object.
    ''' </summary>
    Property SystemObj() As IMMSSystem
        Set(ByVal Value As IMMSSystem)
            mailingSystem = Value
            ' Every assignment reloads the report from the database.
            LoadReportFromData()
        End Set
        Get
            SystemObj = mailingSystem
        End Get
    End Property

    Private Sub LoadReportFromData()
        Try
            'clear crystal report view
            If Not crvOverview.ReportSource Is Nothing Then
                crvOverview.ReportSource = Nothing
            End If
            Dim strSQL As String
            ' The Using block closes the connection when loading finishes, even if Fill or binding
            ' throws.
            Using SqlConn As New SqlConnection(GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString)

                strSQL = "Select * from vw_Overview "

                If SqlConn.State = ConnectionState.Closed Then
                    SqlConn.Open()
                End If
                Dim exp As New SqlDataAdapter(strSQL, SqlConn)

                If rptOverview IsNot Nothing Then rptOverview.Dispose()
                If dsOverview IsNot Nothing Then dsOverview.Dispose()
                dsOverview = New dsOverview
                rptOverview = New crOverview
                ' Rows from the view are loaded without checking the typed dataset's keys and
                ' constraints, so a row that breaks them does not make Fill throw.
                dsOverview.EnforceConstraints = False
                ' Rows land in the dataset table named after the view, which the new report then
                ' reads through SetDataSource.
                exp.Fill(Me.dsOverview, "vw_Overview")
                rptOverview.SetDataSource(dsOverview)
                Me.crvOverview.ReportSource = rptOverview
                Me.crvOverview.Zoom(100)
            End Using
        Catch ex As Exception
            ' Any failure while connecting, filling or binding goes to the form's handler, and the
            ' viewer may be left empty.
            UnExpectedError.HandleException(ex, True)
        End Try

    End Sub
End Class
