' Provides shared helpers that turn loose values into SQL Server date values, double quotes for
' SQL literals and screen field expressions, plus a saver class that writes to the database over a
' SQL connection. The saver's main job rolls up station-level historical events: it fills a
' DataTable through a data adapter, walks each communicating site's controllers, flags matching
' detail rows as deleted and adds one summary row per controller, then sends deletions before
' additions. The adapter is a field that SaveContHistEvents creates and configures, and
' SaveContHistEventsNew reuses it without creating it, so it relies on an earlier
' SaveContHistEvents call on the same instance. A separate method stamps a controller's update
' date and time with two UPDATE statements.
Imports L337Toolkit
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports DraraRen
Imports GenericCommManager
Imports Microsoft.VisualBasic
Imports IMSCore.CoreFramework
Imports System.Windows.Forms

Namespace IMMSSQLDBAccess
Partial Public Class IMMSSQL2005DBAccess
    Inherits IMMSIDBAccess


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' General utils
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' Lets only column names, or the unit expressions the ET reports build from them, be placed
    ''' into a query; anything else throws.
    ''' </summary>
    Private Shared Sub CheckFieldExpression(ByVal fieldName As String)
        ' Nothing skips the check. The pattern allows word characters, whitespace, commas, square
        ' brackets, parentheses and the signs * / . + -, and its * also lets an empty string pass.
        ' For example, "Sum([Flow]) / 60" passes, while any text holding a quote or a semicolon
        ' throws.
        If fieldName IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(fieldName, "^[\w\s,\[\]()*/.+-]*$") Then
            Throw New ArgumentException("Invalid field name.", "fieldName")
        End If
    End Sub

    ''' <summary>
    ''' The function has no declared return type, so it returns Object, which is either a
    ''' SqlDateTime or SqlDateTime.Null. The checks run in order: Nothing, TimeSpan, empty text,
    ''' then parseable date. Any text that IsDate rejects gives Null, and any exception gives
    ''' midnight of today instead of failing.
    ''' </summary>
    Public Shared Function SQLDateTimeValue(ByVal dt As Object)
        Try
            If IsNothing(dt) Then
                Return System.Data.SqlTypes.SqlDateTime.Null
            End If
            ' Only the hours, minutes and seconds of a TimeSpan are put on today's date, so a days
            ' part is dropped. For example, 1.02:30:00 becomes today at 02:30:00.
            If TypeOf (dt) Is TimeSpan Then
                Dim mydt As DateTime
                Dim myTime As TimeSpan = dt
                mydt = New DateTime(Now.Year, Now.Month, Now.Day, myTime.Hours, myTime.Minutes, myTime.Seconds)
                Return New SqlDateTime(mydt)
            End If
            If dt.ToString = "" Then
                Return System.Data.SqlTypes.SqlDateTime.Null
            End If
            If IsDate(dt) Then
                Dim d As DateTime = CDate(dt)
                ' Rebuilding the value from its parts keeps whole seconds and drops any fraction
                ' of a second.
                Dim tmpdate As DateTime = New DateTime(d.Year, CDate(dt).Month, CDate(dt).Day, CDate(dt).Hour, CDate(dt).Minute, CDate(dt).Second)
                ' SqlDateTime cannot hold years before 1753, so such a value keeps its month, day
                ' and time but moves to the current year. A time-only Date such as 08:30 on year 1
                ' becomes today's year at 08:30. If that day does not exist in the current year,
                ' such as February 29, the constructor throws and the catch returns midnight of
                ' today.
                If tmpdate.Year < 1753 Then
                    tmpdate = New DateTime(Now.Year, CDate(dt).Month, CDate(dt).Day, CDate(dt).Hour, CDate(dt).Minute, CDate(dt).Second)
                End If
                Return New SqlDateTime(tmpdate)
            Else
                Return System.Data.SqlTypes.SqlDateTime.Null
            End If
        Catch sqlExc As Data.SqlClient.SqlException
            ' SqlDateTime construction can also throw outside the SQL client types, so both
            ' handlers give the same fallback of midnight today.
            Dim tmpdate As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)
            Return New SqlDateTime(tmpdate)
        Catch exc As Exception
            Dim tmpdate As DateTime = New DateTime(Now.Year, Now.Month, Now.Day, 0, 0, 0)
            Return New SqlDateTime(tmpdate)
        End Try
    End Function
    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a SQL string literal; for example,
    ''' O'Neil becomes O''Neil. An empty string comes back as an empty string, and a Nothing
    ''' argument throws on the Length check.
    ''' </summary>
    Public Shared Function ReplaceSingleQuote(ByVal strValue As String) As String
        If strValue.Length > 0 Then
            Return Replace(strValue, "'", "''")
        Else
            Return ""
        End If
    End Function
#Region "App Settings Saving"

#End Region


End Class

''' <summary>
''' Writes controller history summaries and controller update stamps through the given connection
''' and the system object's sites and controllers. Every failure path hands the exception to
''' mExceptionHandler rather than passing it to the caller.
''' </summary>
Public Class SystemSaverSQL
    Private mExceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSDataAccess")
    Private mSystem As IMMSSystem
    Private mConnection As SqlClient.SqlConnection
    Private mSqlHelper As ZombieIslandSQL

    Const pcstrSoftware As String = "Software"
    ''' <summary>
    ''' The general and public registry keys hold the same path, and only the development key
    ''' differs.
    ''' </summary>
    Const pcstrGeneralRegistryKey As String = "Software\GarviNia\IMMS"
    Const pcstrDevGeneralRegistryKey As String = "Software\GarviNia\IMS Development"
    Const pcstrPublicGeneralRegistryKey As String = "Software\GarviNia\IMMS"
    Const pcstrSettingsRegistryKey As String = "Software\GarviNia\IMMS\Settings"
    Const pcstrSecurityRegistryKey As String = "Software\GarviNia\IMMS\Security"

    ''' <summary>
    ''' Shared by both history methods. SaveContHistEvents replaces it with a new adapter on each
    ''' call and sets its select, insert and delete commands, so any later use sees the commands
    ''' from the last such call.
    ''' </summary>
    Private WithEvents _da As SqlClient.SqlDataAdapter

    Private Sub AddSaveCommand(ByVal cmdNewSetting As SqlClient.SqlCommand)
        Try

        Catch exc As Exception
            mExceptionHandler.HandleException(exc, True)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the system and the connection without opening the connection. The system object
    ''' supplies the site list that both history loops walk.
    ''' </summary>
    Public Sub New(ByVal priam As IMMSSystem, ByVal conn As SqlClient.SqlConnection)
        MyBase.New()

        '** Build the connection
        mConnection = conn
        mSystem = priam

        mSqlHelper = New ZombieIslandSQL()
    End Sub
    ''' <summary>
    ''' SilentSaveAlarmUpdateTime reads this property for the command's connection and passes the
    ''' same field to the helper. Setting it therefore redirects both uses.
    ''' </summary>
    Public Property Connection() As SqlClient.SqlConnection
        Get
            Return mConnection
        End Get
        Set(ByVal value As SqlClient.SqlConnection)
            mConnection = value
        End Set
    End Property
    ''' <summary>
    ''' Selects station-level events newer than a cutoff 31 days back and prepares an insert command
    ''' on a new connection. It does not create the adapter and does not fill the table, so the
    ''' rollup branch below runs only when dt already holds rows.
    ''' </summary>
    Public Sub SaveContHistEventsNew()
        Dim cmInsert As SqlClient.SqlCommand = Nothing
        Dim cmSummaryInsert As SqlClient.SqlCommand = Nothing
        Dim cmDelete As SqlClient.SqlCommand = Nothing
        Try
            Dim bFirstPass As Boolean = False
            Dim bSaveData As Boolean = False
            Dim dblTotalFlow As Double
            Dim dblTotalDuration As Double
            Dim intControllerID As Integer
            Dim dtEarliestStartTime As Date
            Dim strSQL As String
            Dim dtNow As Date = Now.Date.AddDays(-31) 'remember, they always want it one day off!
            ' Here the comparison is greater-than, so the selection keeps the last month's events,
            ' which is the opposite range from SaveContHistEvents.
            strSQL = "Select * from HistoricalEvents where eventdate > '" & Format(dtNow, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' and stationID <> 0"
            Dim strConnString As String = mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString
            Using cnInsert As New Data.SqlClient.SqlConnection(strConnString)
                cmInsert = New SqlClient.SqlCommand(strSQL, cnInsert)
                cmInsert.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                _da.SelectCommand = cmInsert
                strSQL = "INSERT INTO [HistoricalEvents]" & _
                        "     (LocalID, StationID, ProgramLocalID, StartTime, Duration, WaterFlow, EventDate, SSGID, SiteName, ControllerName, StationName, ProgramName)" & _
                        " VALUES" & _
                        "     (@LocalID, @StationID, @ProgramLocalID, @StartTime, @Duration, @WaterFlow, @EventDate, @SSGID, @SiteName, @ControllerName, @StationName, @ProgramName)"
                cmSummaryInsert = New SqlClient.SqlCommand(strSQL, cnInsert)
                cmSummaryInsert.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                cmSummaryInsert.CommandType = Data.CommandType.Text
                Dim dt As New Data.DataTable()
                ' A DataTable created just above starts with no rows, and this test gates the
                ' whole rollup.
                If dt.Rows.Count > 0 Then '2 loops, outer loop sites, inner sums up for a bigger discrete History object

                    For Each s As SiteBase In SystemObject.SystemSites
                        If s.CommEnabled Then
                            For Each ctlr As ControllerBase In s.SiteControllers
                                If ctlr.DownloadSucceeded AndAlso ctlr.ControllerType <> IMMSEnums.ControllerType_e.No_Controller And ctlr.CommEnabled Then
                                    Dim dv As DataRow() = dt.Select("LocalID =" & ctlr.ControllerID)
                                    ' A time-only value near the end of the day serves as the
                                    ' starting minimum, so the first earlier start time replaces
                                    ' it. For example, rows starting at 06:00 and 21:30 leave
                                    ' 06:00.
                                    dtEarliestStartTime = CDate("11:59 PM")
                                    For Each dr As DataRow In dv
                                        If dr.Item("EventDate") = DateAdd("d", -32, DateValue(Now)) Then
                                            bSaveData = True
                                            intControllerID = ctlr.ControllerID
                                            '*Just to make sure we don't pick up any bogus times/durations from the station events
                                            dblTotalFlow = dblTotalFlow + dr("WaterFlow") * (dr("Duration") / 60)
                                            dblTotalDuration = dblTotalDuration + dr("Duration")
                                            If TimeValue(dr("starttime")) < TimeValue(dtEarliestStartTime) Then dtEarliestStartTime = dr("StartTime")
                                        End If
                                        ' In this method every selected row of the controller is
                                        ' flagged for deletion, not only the rows dated 32 days
                                        ' back. bSaveData is also never reset per controller, so
                                        ' once it is set, each later qualifying controller gets a
                                        ' summary row.
                                        bFirstPass = True
                                        Try
                                            dr.Delete() 'Flag the record as deleted
                                        Catch exc As Exception
                                            mExceptionHandler.HandleException(exc, True)
                                        End Try
                                    Next
                                    If bSaveData Then

                                        Dim dr As DataRow = dt.NewRow()
                                        dr.Item("LocalID") = ctlr.ControllerID
                                        dr.Item("StationID") = 0
                                        dr.Item("SSGID") = 0
                                        dr.Item("ProgramLocalID") = 0
                                        dr.Item("StartTime") = Format(dtEarliestStartTime, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
                                        dr.Item("Duration") = dblTotalDuration
                                        dr.Item("WaterFlow") = dblTotalFlow
                                        dr.Item("EventDate") = Format(DateAdd("d", -32, DateValue(Now)), Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
                                        dr.Item("SiteName") = ""
                                        dr.Item("ControllerName") = ""
                                        dr.Item("StationName") = ""
                                        dr.Item("ProgramName") = ""
                                        dt.Rows.Add(dr)
                                    End If
                                    '*Very important to reset these two!
                                    dblTotalDuration = Nothing
                                    dblTotalFlow = Nothing
                                End If
                            Next
                        End If
                    Next
                    Try
                        If bFirstPass = True Then
                            ' GetChanges returns Nothing when no row is in the requested state,
                            ' and the Rows.Count test only runs when bFirstPass shows that a row
                            ' was flagged.
                            Dim dtHold As Data.DataTable = dt.GetChanges(Data.DataRowState.Deleted)
                            If dtHold.Rows.Count > 0 Then
                                _da.Update(dtHold)
                                dtHold.AcceptChanges()
                            End If
                        End If

                        If bSaveData Then
                            Dim dtadd As Data.DataTable = dt.GetChanges(Data.DataRowState.Added)
                            _da.Update(dtadd)
                            dtadd.AcceptChanges()
                        End If
                    Catch exc As Exception
                        mExceptionHandler.HandleException(exc, True)
                    End Try
                End If
            End Using
        Catch exc As Exception
            mExceptionHandler.HandleException(exc, True)
        Finally
            If cmInsert IsNot Nothing Then cmInsert.Dispose()
            If cmSummaryInsert IsNot Nothing Then cmSummaryInsert.Dispose()
            If cmDelete IsNot Nothing Then cmDelete.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Rolls up station events from exactly 32 days ago into one summary row per controller. It
    ''' selects station-level rows older than 31 days, sums matching rows per qualifying controller,
    ''' flags them as deleted and adds a StationID 0 summary row. The deletes go to the database
    ''' before the inserts, all on one new connection opened from the application's current
    ''' connection string.
    ''' </summary>
    Public Sub SaveContHistEvents()
        Dim cmSelect As SqlClient.SqlCommand = Nothing
        Dim cmSummaryInsert As SqlClient.SqlCommand = Nothing
        Dim cmDelete As SqlClient.SqlCommand = Nothing
        Try
            Dim bFirstPass As Boolean = False
            Dim bSaveData As Boolean = False
            Dim dblTotalFlow As Double
            Dim dblTotalDuration As Double
            Dim intControllerID As Integer
            Dim dtEarliestStartTime As Date
            ' A new adapter on each call makes sure the commands set below are the ones that
            ' Update uses.
            _da = New SqlClient.SqlDataAdapter()

            Dim strSQL As String
            Dim strConnString As String = mdlApplicationFeatures.ApplicationFeaturesManager.CurrentConnectionString
            Using cnInsert As New Data.SqlClient.SqlConnection(strConnString)
                Dim dtNow As Date = Now.Date.AddDays(-31) 'remember, they always want it one day off!
                ' The cutoff is midnight 31 days ago in the sortable pattern, so SQL Server reads
                ' the date the same way whatever its language setting. Station-level rows older
                ' than the cutoff only; the last month's events stay as they are.
                strSQL = "Select * from HistoricalEvents where eventdate < '" & Format(dtNow, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' and stationID <> 0"
                cmSelect = New SqlClient.SqlCommand(strSQL, cnInsert)
                cmSelect.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                _da.SelectCommand = cmSelect

                strSQL = "INSERT INTO [HistoricalEvents]" & _
                        "     (LocalID, StationID, ProgramLocalID, StartTime, Duration, WaterFlow, EventDate, SSGID, SiteName, ControllerName, StationName, ProgramName)" & _
                        " VALUES" & _
                        "     (@LocalID, @StationID, @ProgramLocalID, @StartTime, @Duration, @WaterFlow, @EventDate, @SSGID, @SiteName, @ControllerName, @StationName, @ProgramName)"
                Dim param As SqlParameter
                cmSummaryInsert = New SqlClient.SqlCommand(strSQL, cnInsert)
                cmSummaryInsert.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                cmSummaryInsert.CommandType = Data.CommandType.Text
                Dim ictr As Integer = 0
                ' Builds the twelve insert parameters in the same order as the INSERT column list,
                ' with index 0 to 11. SourceColumn ties each parameter to the DataRow column of
                ' the same name when the adapter inserts added rows. Duration and WaterFlow are
                ' typed Int32, so the summed Double totals are sent as integers.
                Do
                    param = New SqlParameter
                    Select Case ictr
                        Case 0
                            param.ParameterName = "@LocalID"
                            param.DbType = DbType.Int32
                            param.SourceColumn = "LocalID"
                        Case 1
                            param.ParameterName = "@StationID"
                            param.DbType = DbType.Int32
                            param.SourceColumn = "StationID"
                        Case 2
                            param.ParameterName = "@ProgramLocalID"
                            param.DbType = DbType.Int32
                            param.SourceColumn = "ProgramLocalID"
                        Case 3
                            param.ParameterName = "@StartTime"
                            param.DbType = DbType.DateTime
                            param.SourceColumn = "StartTime"
                        Case 4
                            param.ParameterName = "@Duration"
                            param.DbType = DbType.Int32
                            param.SourceColumn = "Duration"
                        Case 5
                            param.ParameterName = "@WaterFlow"
                            param.DbType = DbType.Int32
                            param.SourceColumn = "WaterFlow"
                        Case 6
                            param.ParameterName = "@EventDate"
                            param.DbType = DbType.DateTime
                            param.SourceColumn = "EventDate"
                        Case 7
                            param.ParameterName = "@SSGID"
                            param.DbType = DbType.Int32
                            param.SourceColumn = "SSGID"
                        Case 8
                            param.ParameterName = "@SiteName"
                            param.DbType = DbType.String
                            param.SourceColumn = "SiteName"
                        Case 9
                            param.ParameterName = "@ControllerName"
                            param.DbType = DbType.String
                            param.SourceColumn = "ControllerName"
                        Case 10
                            param.ParameterName = "@StationName"
                            param.DbType = DbType.String
                            param.SourceColumn = "StationName"
                        Case 11
                            param.ParameterName = "@ProgramName"
                            param.DbType = DbType.String
                            param.SourceColumn = "ProgramName"
                    End Select
                    cmSummaryInsert.Parameters.Add(param)
                    ictr += 1
                Loop While ictr < 12

                _da.InsertCommand = cmSummaryInsert

                cmDelete = New SqlClient.SqlCommand("DELETE FROM HistoricalEvents WHERE HistID = @HistID", cnInsert)
                param = New SqlParameter
                param.ParameterName = "@HistID"
                ' A row flagged as deleted has no current values, so the delete key has to come
                ' from the Original version of HistID.
                param.SourceVersion = DataRowVersion.Original
                param.SourceColumn = "HistID"
                param.DbType = DbType.Int32
                cmDelete.Parameters.Add(param)
                _da.DeleteCommand = cmDelete

                Dim dt As New Data.DataTable
                ' Fill builds the table's columns from the query, so HistID, EventDate and the
                ' other columns used below come from the HistoricalEvents schema.
                _da.Fill(dt)
                If dt.Rows.Count > 0 Then '2 loops, outer loop sites, inner sums up for a bigger discrete History object
                    ' Only controllers on comm-enabled sites that downloaded successfully, have a
                    ' real controller type and are comm-enabled themselves get a summary. Rows for
                    ' any other LocalID stay untouched.
                    For Each s As SiteBase In SystemObject.SystemSites
                        If s.CommEnabled Then
                            For Each ctlr As ControllerBase In s.SiteControllers
                                If ctlr.DownloadSucceeded AndAlso ctlr.ControllerType <> IMMSEnums.ControllerType_e.No_Controller And ctlr.CommEnabled Then
                                    Dim dv As DataRow() = dt.Select("LocalID =" & ctlr.ControllerID)
                                    dtEarliestStartTime = CDate("11:59 PM")
                                    For Each dr As DataRow In dv
                                        ' Only rows dated exactly 32 days back are added into the
                                        ' totals and flagged for deletion below.
                                        If dr.Item("EventDate") = DateAdd("d", -32, DateValue(Now)) Then
                                            bSaveData = True
                                            intControllerID = ctlr.ControllerID
                                            '*Just to make sure we don't pick up any bogus times/durations from the station events
                                            dblTotalFlow = dblTotalFlow + dr("WaterFlow") * (dr("Duration") / 60)
                                            dblTotalDuration = dblTotalDuration + dr("Duration")
                                            ' TimeValue compares only the time of day, so the date
                                            ' part of StartTime does not affect which start time
                                            ' is earliest.
                                            If TimeValue(dr("starttime")) < TimeValue(dtEarliestStartTime) Then dtEarliestStartTime = dr("StartTime")
                                            ' bFirstPass is set only in the same branch that sets
                                            ' bSaveData, so it also shows that at least one
                                            ' summary row was added.
                                            bFirstPass = True
                                            Try
                                                ' Delete only marks the row. The adapter removes it
                                                ' from the database later through the DeleteCommand,
                                                ' keyed on the original HistID.
                                                dr.Delete() 'Flag the record as deleted
                                            Catch exc As Exception
                                                mExceptionHandler.HandleException(exc, True)
                                            End Try
                                        End If
                                    Next
                                    If bSaveData Then

                                        ' The summary row uses StationID 0, and both selects
                                        ' filter on stationID <> 0, so summary rows are never
                                        ' picked up and rolled up again.
                                        Dim dr As DataRow = dt.NewRow()
                                        dr.Item("LocalID") = ctlr.ControllerID
                                        dr.Item("StationID") = 0
                                        dr.Item("SSGID") = 0
                                        dr.Item("ProgramLocalID") = 0
                                        dr.Item("StartTime") = Format(dtEarliestStartTime, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
                                        dr.Item("Duration") = dblTotalDuration
                                        dr.Item("WaterFlow") = dblTotalFlow
                                        dr.Item("EventDate") = Format(DateAdd("d", -32, DateValue(Now)), Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
                                        dr.Item("SiteName") = ""
                                        dr.Item("ControllerName") = ""
                                        dr.Item("StationName") = ""
                                        dr.Item("ProgramName") = ""
                                        dt.Rows.Add(dr)
                                    End If
                                    '*Very important to reset these!
                                    dblTotalDuration = Nothing
                                    dblTotalFlow = Nothing
                                    ' Resetting this flag per controller keeps a controller with
                                    ' no rows from that date from getting a summary row built from
                                    ' zero totals.
                                    bSaveData = False
                                End If
                            Next
                        End If
                    Next
                    Try
                        If bFirstPass = True Then
                            ' Deletions go first, so the detail rows are gone before their summary
                            ' rows are inserted. AcceptChanges here applies only to the copy that
                            ' GetChanges returned, not to dt.
                            Dim dtHold As Data.DataTable = dt.GetChanges(Data.DataRowState.Deleted)
                            If dtHold.Rows.Count > 0 Then
                                _da.Update(dtHold)
                                dtHold.AcceptChanges()
                            End If
                        End If

                        ' Because bFirstPass implies an added row, GetChanges(Added) does not
                        ' return Nothing here.
                        If bFirstPass = True Then
                            Dim dtadd As Data.DataTable = dt.GetChanges(Data.DataRowState.Added)
                            _da.Update(dtadd)
                            dtadd.AcceptChanges()
                        End If
                    Catch exc As Exception
                        mExceptionHandler.HandleException(exc, True)
                    End Try
                End If
            End Using
        Catch exc As Exception
            mExceptionHandler.HandleException(exc, True)
        Finally
            If cmSelect IsNot Nothing Then cmSelect.Dispose()
            If cmSummaryInsert IsNot Nothing Then cmSummaryInsert.Dispose()
            If cmDelete IsNot Nothing Then cmDelete.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The history methods read SystemSites through this property, so it must be set, through the
    ''' constructor or this setter, before either method runs.
    ''' </summary>
    Public Property SystemObject() As IMMSSystem
        Get
            Return mSystem
        End Get
        Set(ByVal value As IMMSSystem)
            mSystem = value
        End Set
    End Property

    ''' <summary>
    ''' Sets a controller's update date and update time to the same value with two UPDATE statements
    ''' that reuse one command. The controller and location IDs are integers turned into text, and
    ''' the timestamp uses the sortable pattern so the server reads it the same way under any
    ''' language setting.
    ''' </summary>
    Public Sub SilentSaveAlarmUpdateTime(ByVal iCtlrID As Integer, ByVal iLocID As Integer, ByVal timeVal As DateTime)
        Dim cmToSave As New SqlClient.SqlCommand
        cmToSave.CommandTimeout = GlobalUtility.IMMSCommandTimeout
        AddSaveCommand(cmToSave)
        Dim strSQL As String
        Try
            strSQL = "update controllers set updatedate = '" + Format(timeVal, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) + _
                "' where controllerid = " + CStr(iCtlrID) + " and locationid = " + CStr(iLocID)

            cmToSave.Connection = Me.Connection
            cmToSave.CommandText = strSQL
            ' Both statements go through the same helper with the same connection field. If the
            ' first statement throws, the catch skips the second one.
            mSqlHelper.DBExecuteSQL(mConnection, cmToSave, False)

            strSQL = "update controllers set updatetime = '" + Format(timeVal, Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) + _
                "' where controllerid = " + CStr(iCtlrID) + " and locationid = " + CStr(iLocID)


            cmToSave.CommandText = strSQL
            mSqlHelper.DBExecuteSQL(mConnection, cmToSave, False)

        Catch exc As Exception
            mExceptionHandler.HandleException(exc, True)
        End Try
    End Sub

End Class


#Region " Network Interface Card Utilities"

#End Region

End Namespace
