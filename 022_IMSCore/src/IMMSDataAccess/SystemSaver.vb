' Writes the in-memory system model held by an IMMSSystem object to an OLE DB database, plus a few
' separate history and report tables. SaveDB is the main path: it opens one transaction on the
' supplied connection and runs SaveSystemInfo, SaveControllerData, SaveAllSites, SaveOffDates and
' SaveNotes in that order. Each of those steps deletes its tables and re-inserts rows built by
' joining values into literal SQL text, and the first False rolls everything back.
' SaveContHistEvents and SaveContTodaysEvents keep the HistoricalEvents table, while
' SaveCommReport writes a report and its child rows through data adapters on fresh connections.
' The workTable and _da fields are shared state: OnRowUpdated reads the current workTable name to
' decide whether to fetch the new report identity for the child rows.
Imports System.Data.OleDb
Imports System.Threading
Imports L337Toolkit
Imports GenericCommManager
Imports GenericCommManager.mdlApplicationFeatures
Imports GenericCommManager.mdlDeclarations
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports IMSCore.CoreFramework

Namespace IMMSDataAccess

    ' Stores all of the values that must be saved by the database
    ' when The user choose to exit the program.
    '   ** This saves the whole database every time
    ' Works as AddNew() since the database is cleaned before hand
    Public Class SystemSaver

#Region "Feilds and Properties"

        ''' <summary>
        ''' Used by the Catch blocks that do not build their own handler; each logs the exception
        ''' with True and then either carries on or returns False. SaveProgram and SaveRuntime
        ''' rethrow after logging.
        ''' </summary>
        Private errHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSDataAccess")
        ''' <summary>
        ''' The model being written. SystemObject returns this same field, so methods that read
        ''' either name always see one object.
        ''' </summary>
        Private imsSystem As IMSCore.CoreFramework.IMMSSystem
        ''' <summary>
        ''' Connection for the transactional save path. SaveDB calls BeginTransaction on it, so it
        ''' must already be open. The helpers set each command's Connection from the Connection
        ''' property, which returns this field.
        ''' </summary>
        Private dbConnection As OleDbConnection
        Private nextLocalID As Integer = 1
        Private recordCount As Integer
        ''' <summary>
        ''' Set by SaveDB when any step in its chain returns False. It is reset at the start of each
        ''' SaveDB call so a previous failure cannot roll back the next save.
        ''' </summary>
        Private saveFailed As Boolean
        ''' <summary>
        ''' Transaction opened by SaveDB. AttachTransaction copies it onto each command, so the
        ''' deletes and inserts of one SaveDB call commit or roll back together.
        ''' </summary>
        Private saveTransaction As OleDbTransaction
        ''' <summary>
        ''' Most statements on the transactional path run through its DBExecuteSQL, passing a
        ''' connection, a prepared command and False. SaveSystemWaterWindow instead executes its
        ''' command directly.
        ''' </summary>
        Private dbHelper As ZombieIsland = New ZombieIsland()

        Private Const RegSoftwareKey As String = "Software"

        Private Const RegAppKey As String = "Software\Contoso Systems\IMMS"
        Private Const RegDevelopmentKey As String = "Software\Contoso Systems\IMS Development"
        Private Const RegAppKeyAlt As String = "Software\Contoso Systems\IMMS"

        Private Const RegSettingsKey As String = "Software\Contoso Systems\IMMS\Settings"
        Private Const RegSecurityKey As String = "Software\Contoso Systems\IMMS\Security"

        ''' <summary>
        ''' Replaced in the constructor by an adapter that has empty select text and is bound to the
        ''' given connection.
        ''' </summary>
        Private baseAdapter As New System.Data.OleDb.OleDbDataAdapter()
        ''' <summary>
        ''' Holds the DataTable most recently built by SaveContTodaysEvents or one of the
        ''' comm-report saves. OnRowUpdated switches on its TableName, so the name each save gives
        ''' its table decides what the handler does for that save's inserted rows.
        ''' </summary>
        Private workTable As DataTable

        ''' <summary>
        ''' Declared WithEvents so that OnRowUpdated handles RowUpdated. Each save stores a new
        ''' adapter here, and on assignment VB moves the handler to the new instance. Only the
        ''' adapter stored last raises events into OnRowUpdated.
        ''' </summary>
        Private WithEvents _da As OleDbDataAdapter

        ''' <summary>
        ''' Exposes the model held in imsSystem. SaveDB and SaveDBSmarter stop early when it is
        ''' Nothing, and the loops in the save helpers walk its sites, off dates and notes.
        ''' </summary>
        Public Property SystemObject() As IMSCore.CoreFramework.IMMSSystem
            Get
                Return imsSystem
            End Get
            Set(value As IMSCore.CoreFramework.IMMSSystem)
                imsSystem = value
            End Set
        End Property

        ''' <summary>
        ''' Wraps dbConnection. Helpers set command connections from this property but pass
        ''' dbConnection to DBExecuteSQL; both are the same object.
        ''' </summary>
        Public Property Connection() As OleDbConnection
            Get
                Return dbConnection
            End Get
            Set(value As OleDbConnection)
                dbConnection = value
            End Set
        End Property

#End Region

#Region "Save buton code"

        ' Constructor
        Public Sub New(ByVal priam As IMSCore.CoreFramework.IMMSSystem, ByVal conn As OleDbConnection)
            Try
                ' Stores the model and the connection used by SaveDB and its helpers. The
                ' connection is not opened here, so the caller must open it before SaveDB begins
                ' its transaction.
                imsSystem = priam
                dbConnection = conn
                ' Empty select text: this only binds the adapter to the supplied connection.
                baseAdapter = New OleDb.OleDbDataAdapter("", conn)
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Sub

        ' Cycles thought each station and saves that logs
        Public Sub SaveContHistEvents()
            Try
                Dim x As Integer
                Dim ContID As Integer
                Dim DelCom As OleDbCommand
                Dim DBTable2 As System.Data.DataTable
                Dim Row() As DataRow
                Dim Row2 As DataRow

                Dim New_Row As DataRow

                Dim sql As String
                Dim value As OleDbParameter

                Dim DeleteTest As Boolean
                Dim InsertTest As Boolean

                Dim StartTime As DateTime
                Dim TotalTime As Double
                Dim WF As Double

                Dim InsertCom As OleDbCommand
                Dim y As DataTable

                Dim ChangedTable As DataTable

                Dim s As IMSCore.CoreFramework.SiteBase
                Dim c As IMSCore.CoreFramework.ControllerBase

                ' A fresh adapter for this run. Assigning it to the WithEvents field routes its
                ' RowUpdated events to OnRowUpdated.
                _da = New OleDbDataAdapter()

                ' Selects per-station events whose date is more than 31 days from today in either
                ' direction, because of abs. For example, an event 32 days back gives a datediff
                ' of -32 and abs 32, so it is selected; one 31 days back is not. Rows with
                ' StationID 0 are the daily summaries this method writes, so excluding them stops
                ' earlier summaries from being selected and deleted again. Today is formatted at
                ' midnight in the sortable pattern for the comparison.
                sql = "Select * from HistoricalEvents where abs(datediff('d',  eventdate, '" & Format(DateValue(CStr(Now)), Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "')) > 31 and stationID <> 0"
                ' Uses its own connection from the current connection string, not the class
                ' connection, so this work sits outside any SaveDB transaction. It is never opened
                ' explicitly: Fill and Update open a closed connection and close it again.
                Using MyCon As New OleDb.OleDbConnection(ApplicationFeaturesManager.CurrentConnectionString)

                    DelCom = New OleDbCommand(sql, MyCon)

                    _da.SelectCommand = DelCom


                    ' OleDb binds parameters by position, not by name. The twelve parameters added
                    ' in the loop below must therefore stay in the same order as this VALUES list;
                    ' the @ names are only labels.
                    sql = "INSERT INTO [HistoricalEvents] " &
                          "    (LocalID, StationID, ProgramLocalID, StartTime, Duration, WaterFlow, EventDate, SSGID, SiteName, ControllerName, StationName, ProgramName)" &
                          " VALUES " &
                          "    (@LocalID, @StationID, @ProgramLocalID, @StartTime, @Duration, @WaterFlow, @EventDate, @SSGID, @SiteName, @ControllerName, @StationName, @ProgramName)"

                    InsertCom = New OleDbCommand(sql, MyCon)
                    InsertCom.CommandType = CommandType.Text

                    ' Each pass builds one parameter whose SourceColumn ties it to a DataTable
                    ' column, so during Update the adapter fills it from each added summary row.
                    For x = 0 To 11
                        value = New OleDbParameter()

                        Select Case x
                            Case 0
                                value.ParameterName = "@LocalID"
                                value.OleDbType = OleDbType.Integer
                                value.SourceColumn = "LocalID"

                            Case 1
                                value.ParameterName = "@StationID"
                                value.OleDbType = OleDbType.Integer
                                value.SourceColumn = "StationID"

                            Case 2
                                value.ParameterName = "@ProgramLocalID"
                                value.OleDbType = OleDbType.Integer
                                value.SourceColumn = "ProgramLocalID"

                            Case 3
                                value.ParameterName = "@StartTime"
                                value.OleDbType = OleDbType.Date
                                value.SourceColumn = "StartTime"

                            Case 4
                                value.ParameterName = "@Duration"
                                value.OleDbType = OleDbType.Integer
                                value.SourceColumn = "Duration"

                            Case 5
                                value.ParameterName = "@WaterFlow"
                                value.OleDbType = OleDbType.Integer
                                value.SourceColumn = "WaterFlow"

                            Case 6
                                value.ParameterName = "@EventDate"
                                value.OleDbType = OleDbType.Date
                                value.SourceColumn = "EventDate"

                            Case 7
                                value.ParameterName = "@SSGID"
                                value.OleDbType = OleDbType.Integer
                                value.SourceColumn = "SSGID"


                            Case 8
                                value.ParameterName = "@SiteName"
                                value.OleDbType = OleDbType.VarChar
                                value.SourceColumn = "SiteName"

                            Case 9
                                value.ParameterName = "@ControllerName"
                                value.OleDbType = OleDbType.VarChar
                                value.SourceColumn = "ControllerName"

                            Case 10
                                value.ParameterName = "@StationName"
                                value.OleDbType = OleDbType.VarChar
                                value.SourceColumn = "StationName"

                            Case 11
                                value.ParameterName = "@ProgramName"
                                value.OleDbType = OleDbType.VarChar
                                value.SourceColumn = "ProgramName"

                        End Select

                        InsertCom.Parameters.Add(value)

                    Next
                    ' Used only when Update sends the summary rows added below.
                    _da.InsertCommand = InsertCom

                    ' The single ? is filled from the HistID of each row being deleted.
                    DelCom = New OleDbCommand("DELETE * FROM HistoricalEvents WHERE HistID = ?", MyCon)

                    value = New OleDbParameter()

                    ' A deleted DataRow only exposes its Original DataRowVersion. The key must be
                    ' read from that version, or binding the parameter would fail during Update.
                    value.SourceVersion = DataRowVersion.Original
                    value.SourceColumn = "HistID"
                    value.OleDbType = OleDbType.Integer

                    DelCom.Parameters.Add(value)

                    _da.DeleteCommand = DelCom

                    DBTable2 = New DataTable()
                    ' Fill opens MyCon, loads the old per-station events and closes the
                    ' connection. The result's columns become the table's columns, which is why
                    ' the summary rows below can set values by column name.
                    _da.Fill(DBTable2)

                    ' If the database starts this will not be triggered
                    ' this is intendant
                    If DBTable2.Rows.Count > 0 Then

                        ' Cycles through sites
                        For Each s In SystemObject.SystemSites
                            ' collects events from each controller
                            For Each c In s.SiteControllers
                                ' Makes sure that this is an actual controller, not just a place holder
                                If c.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then
                                    ' Pulls all relivent events
                                    Row = DBTable2.Select("LocalID =" & c.ControllerID)
                                    'Loops thought each matching log
                                    StartTime = CDate("11:59 PM")
                                    ' StartTime was just reset to 11:59 PM, later than nearly any
                                    ' event time. The first matching row replaces it, so it ends
                                    ' as the earliest start among that day's rows.
                                    For Each Row2 In Row
                                        ' Only rows dated exactly 32 days before today are folded
                                        ' into the summary, yet every row Select returned is
                                        ' deleted below. Older days still present are therefore
                                        ' removed without a summary. For example, a row from 32
                                        ' days back adds to the totals, while one from 40 days
                                        ' back is only deleted.
                                        If Row2("EventDate") = DateAdd("d", -32, DateValue(Now)) Then
                                            InsertTest = True
                                            ContID = c.ControllerID
                                            ' Adds flow weighted by duration divided by 60; the /
                                            ' operator gives a fractional result. Example: rows
                                            ' with flow 10 and duration 30, and flow 6 and
                                            ' duration 90, give 10*0.5 + 6*1.5 = 14, and TotalTime
                                            ' becomes 120.
                                            WF = WF + (Row2("WaterFlow") * (Row2("Duration") / 60))
                                            TotalTime = TotalTime + Row2("Duration")
                                            ' Compares only the time of day, so the date parts
                                            ' stored with the start times do not affect which
                                            ' start is earliest.
                                            If TimeValue(Row2("starttime")) < TimeValue(StartTime) Then
                                                StartTime = Row2("StartTime")
                                            End If
                                        End If
                                        ' Records that at least one row was marked deleted. It is
                                        ' never cleared inside the loops, so a deletion for any
                                        ' one controller is enough to send the delete batch later.
                                        DeleteTest = True
                                        ' Deltes event
                                        Try
                                            ' Delete only marks the row; nothing leaves the
                                            ' database until Update runs the delete command. A
                                            ' failure here is logged and the loop moves on to the
                                            ' next row.
                                            Row2.Delete()
                                        Catch ex As Exception
                                            errHandler.HandleException(ex, True)
                                        End Try

                                    Next
                                    ' if there were events for that day saves one summary event
                                    If InsertTest = True Then
                                        ' Builds the one summary row for this controller.
                                        ' StationID, SSGID and ProgramLocalID are 0 and the names
                                        ' are empty; the zero StationID is what keeps the row out
                                        ' of the next run's select.
                                        New_Row = DBTable2.NewRow()


                                        New_Row("LocalID") = c.ControllerID
                                        New_Row("StationID") = 0
                                        New_Row("SSGID") = 0
                                        New_Row("ProgramLocalID") = 0
                                        New_Row("StartTime") = StartTime
                                        New_Row("Duration") = TotalTime
                                        New_Row("WaterFlow") = WF
                                        ' EventDate is the same 32-days-back date the rows were
                                        ' matched on, so the summary stands in for that day's
                                        ' per-station events.
                                        New_Row("EventDate") = Format(DateAdd("d", -32, DateValue(Now)), Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
                                        New_Row("SiteName") = ""
                                        New_Row("ControllerName") = ""
                                        New_Row("StationName") = ""
                                        New_Row("ProgramName") = ""

                                        DBTable2.Rows.Add(New_Row)
                                    End If
                                    ' Totals and the flag are cleared per controller, so one
                                    ' controller's flow and time never carry into the next
                                    ' controller's summary.
                                    TotalTime = 0
                                    WF = 0
                                    InsertTest = False
                                End If
                            Next
                        Next

                        ' Deletes and inserts share this Try. If sending the deletes throws, the
                        ' summaries are not inserted either.
                        Try
                            If DeleteTest = True Then
                                ' Only remove events from the DB

                                ChangedTable = DBTable2.GetChanges(DataRowState.Deleted)

                                ' GetChanges returns a copy holding only the deleted rows. Update
                                ' runs the delete command once per row in that copy, and
                                ' AcceptChanges clears the copy's pending state, not DBTable2's.
                                If ChangedTable.Rows.Count > 0 Then

                                    _da.Update(ChangedTable)
                                    ChangedTable.AcceptChanges()

                                End If

                            End If

                            ' Adds new events
                            If Not DBTable2.GetChanges(DataRowState.Added) Is Nothing Then

                                ' The added rows go into a separate copy, so this Update runs only
                                ' the insert command, binding the twelve parameters from each
                                ' summary row.
                                y = DBTable2.GetChanges(DataRowState.Added)
                                _da.Update(y)
                                y.AcceptChanges()

                            End If

                        Catch ex As Exception
                            errHandler.HandleException(ex, True)
                        End Try
                    End If
                End Using
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try


        End Sub

        ' Save Todays events
        Public Function SaveContTodaysEvents() As Boolean

            Try
                Dim z1 As ControllerEmulation.StartTimeProgramBands
                Dim DeleteCommand As OleDbCommandBuilder
                Dim MyCmdWrite As OleDbCommand

                Dim MySub As ControllerEmulation.EMUSubEvent
                Dim DelString As String
                Dim PA As ZombieIsland
                Dim s As IMSCore.CoreFramework.SiteBase
                Dim c As IMSCore.CoreFramework.ControllerBase
                Dim Add As Boolean
                Dim MyNewRow As DataRow

                ' Removes any rows already saved for today before re-adding them, so running this
                ' more than once on the same day leaves one set of today's events rather than
                ' duplicates.
                DelString = "Delete from HistoricalEvents where eventdate = #" & Format(DateValue(CStr(Now)), Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "#;"
                _da = New OleDbDataAdapter()
                ' Maps the source table name to the DataTable of the same name.
                _da.TableMappings.Add("HistoricalEvents", "HistoricalEvents")
                PA = New ZombieIsland()

                MyCmdWrite = New OleDbCommand()
                MyCmdWrite.Connection = Connection
                MyCmdWrite.CommandText = DelString
                MyCmdWrite.CommandType = CommandType.Text
                ' Runs on the class connection with no transaction attached, so it does not depend
                ' on any SaveDB transaction.
                PA.DBExecuteSQL(Connection, MyCmdWrite, False)

                MyCmdWrite = New OleDbCommand()
                MyCmdWrite.Connection = Connection
                ' Selects today's rows, which the delete has just cleared. Fill is used here for
                ' the column layout, giving workTable the nine columns the new rows set.
                MyCmdWrite.CommandText = "Select LocalID, StationID, ProgramLocalID, StartTime, Duration, WaterFlow, EventDate, WaterFlowSetting, SSGID from HistoricalEvents where eventdate = #" & Format(DateValue(CStr(Now)), Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "#;"
                MyCmdWrite.CommandType = CommandType.Text
                workTable = New DataTable("HistoricalEvents")
                _da.SelectCommand = MyCmdWrite
                _da.Fill(workTable)

                ' The command builder derives the INSERT from the adapter's select text. The
                ' insert columns are therefore exactly the nine selected columns, and changing the
                ' select changes the insert.
                DeleteCommand = New OleDbCommandBuilder()
                DeleteCommand.DataAdapter = _da
                MyCmdWrite = DeleteCommand.GetInsertCommand()
                _da.InsertCommand = MyCmdWrite
                MyCmdWrite.CommandType = CommandType.Text
                ' The generated insert uses the select command's connection, here the class
                ' connection. It is opened when closed and this method does not close it again.
                If MyCmdWrite.Connection.State = ConnectionState.Closed Then
                    MyCmdWrite.Connection.Open()
                End If

                ' This instance is replaced for each controller by the bands at index 0 of its
                ' emulator's BandCollectionsByDay.
                z1 = New ControllerEmulation.StartTimeProgramBands()
                For Each s In SystemObject.SystemSites
                    For Each c In s.SiteControllers
                        If c.ControllerType <> IMMSEnums.ControllerType_e.No_Controller Then
                            z1 = c.Emulator.BandCollectionsByDay(0)

                            For Each SB As ControllerEmulation.StartTimeProgramBand In z1
                                ' Sorting with Nothing uses the default comparer, so each band's
                                ' rows are added in that sorted order.
                                SB.SubEvents.Sort(Nothing)
                                For Each MySub In SB.SubEvents
                                    MyNewRow = workTable.NewRow()
                                    ' Marks that this controller produced at least one row. A
                                    ' controller with no sub events leaves it False, so no empty
                                    ' batch is sent.
                                    Add = True


                                    MyNewRow("LocalID") = c.ControllerID
                                    MyNewRow("StationID") = MySub.StationID
                                    MyNewRow("ProgramLocalID") = MySub.ProgramID
                                    ' TimeValue keeps only the time of day, formatted with the
                                    ' sortable pattern; EventDate below carries the date.
                                    MyNewRow("StartTime") = Format(TimeValue(MySub.StartTimeEmulated), Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern)
                                    MyNewRow("Duration") = MySub.Duration
                                    MyNewRow("WaterFlow") = MySub.WaterFlow
                                    ' Now.Date is today at midnight, the same date the delete and
                                    ' select above compare eventdate against.
                                    MyNewRow("EventDate") = Now.Date
                                    MyNewRow("WaterFlowSetting") = 0
                                    MyNewRow("SSGID") = MySub.SSGID
                                    workTable.Rows.Add(MyNewRow)
                                Next
                            Next
                            If Add = True Then
                                ' Sends only this controller's new rows. AcceptChanges then marks
                                ' them unchanged, so the next controller's Update does not insert
                                ' them again.
                                _da.Update(workTable.GetChanges(DataRowState.Added))
                                workTable.AcceptChanges()
                                Add = False
                            End If
                        End If
                    Next
                Next
                workTable.Dispose()
            Catch ex As Exception
                ' Logs through a handler built here rather than the errHandler field; the function
                ' returns without throwing.
                Dim MyUnexpectedExceptionHandler As UnexpectedExceptionHandler
                MyUnexpectedExceptionHandler = New UnexpectedExceptionHandler("IMMSDataAccess")
                MyUnexpectedExceptionHandler.HandleException(ex, True)
            End Try

        End Function

        ' Save the information regarding the communication to the databse
        Public Function SaveCommReport(ByVal commRPT As CommTransmissionReport) As Boolean
            Try
                'check to make sure that the report is not nothing
                If commRPT Is Nothing Then Exit Function

                Dim qrySave As String
                Dim smh As System.Data.OleDb.OleDbCommand
                Dim cl As DataColumn
                Dim MyNewRow2 As DataRow

                ' OleDb parameters are positional, so the four parameters added below must match
                ' the order of this VALUES list; the @ names are labels only.
                qrySave = "INSERT INTO [CommReports]     (ReportDate, ReportTime, Description, TransmissionType) VALUES     (@ReportDate, @ReportTime, @Description, @TransmissionType)"

                ' Opens its own connection from the current connection string, so the report is
                ' written outside any SaveDB transaction. The identity query in OnRowUpdated runs
                ' on this same connection.
                Using cn As New OleDb.OleDbConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    Dim value As OleDb.OleDbParameter


                    smh = New OleDb.OleDbCommand(qrySave, cn)
                    smh.CommandType = CommandType.Text

                    ' Index 0 describes the ID column only for it to be skipped. Indexes 1 to 4
                    ' line up with ReportDate, ReportTime, Description and TransmissionType in the
                    ' VALUES list.
                    For f As Integer = 0 To 4
                        value = New OleDb.OleDbParameter()

                        Select Case f
                            Case 0
                                value.ParameterName = "@ID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "ID"
                            Case 1
                                value.ParameterName = "@ReportDate"
                                value.OleDbType = OleDb.OleDbType.Date
                                value.SourceColumn = "ReportDate"
                            Case 2
                                value.ParameterName = "@ReportTime"
                                value.OleDbType = OleDb.OleDbType.Date
                                value.SourceColumn = "ReportTime"
                            Case 3
                                value.ParameterName = "@Description"
                                value.OleDbType = OleDb.OleDbType.Char
                                value.SourceColumn = "Description"
                            Case 4
                                value.ParameterName = "@TransmissionType"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "TransmissionType"
                        End Select
                        'the ID is not inserted
                        If f > 0 Then smh.Parameters.Add(value)


                    Next

                    ' Opening the connection here keeps it open through Update. When OnRowUpdated
                    ' runs its identity query on e.Command.Connection, that is the open connection
                    ' that made the insert. The Using block closes it afterward.
                    If smh.Connection.State = ConnectionState.Closed Then
                        smh.Connection.Open()
                    End If

                    'creating the temp table for the new row
                    workTable = New DataTable("CommReports")

                    ' The table name set just above must be exactly CommReports, because
                    ' OnRowUpdated fetches the identity only for that name. ID stays in the local
                    ' table but is never sent, since the insert command has no parameter for it.
                    cl = New DataColumn("ID", GetType(System.Int32))
                    cl.AutoIncrementSeed = (-1)
                    cl.AutoIncrementStep = (-1)
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("ReportDate", GetType(DateTime))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("ReportTime", GetType(DateTime))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("Description", GetType(String))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("TransmissionType", GetType(Integer))
                    workTable.Columns.Add(cl)

                    'dumping the info into the dataTable
                    MyNewRow2 = workTable.NewRow()
                    ' Date and time go into separate columns: .Date drops the time of day from
                    ' ReportDate, while ReportTime is stored as given.
                    MyNewRow2("ReportDate") = commRPT.ReportDate.Date
                    MyNewRow2("ReportTime") = commRPT.ReportTime
                    ' Description receives the simple summary's main command. A report without a
                    ' simple summary throws here and is logged, and neither the report nor its
                    ' child rows are saved.
                    MyNewRow2("Description") = commRPT.SimpleSummary.MainCommand
                    MyNewRow2("TransmissionType") = commRPT.TransmissionType
                    workTable.Rows.Add(MyNewRow2)

                    ' A new adapter in the WithEvents field, so its RowUpdated reaches
                    ' OnRowUpdated. Only an insert command is needed because the single row is in
                    ' the Added state.
                    _da = New OleDb.OleDbDataAdapter()
                    _da.InsertCommand = smh

                    _da.TableMappings.Add("CommReports", "CommReports")
                    _da.InsertCommand = smh
                    ' Update inserts the one added row. During it, OnRowUpdated reads the new
                    ' identity and stores it in SystemObject.LastCommReport.ID. The child saves
                    ' that follow write commRPT.ID as CommReportID, so they link to this report
                    ' only when commRPT is that same LastCommReport object.
                    _da.Update(workTable.GetChanges(DataRowState.Added))
                    workTable.AcceptChanges()

                    'cleanup
                    workTable.Dispose()

                    'Save all the other information
                    SaveCommListenerItems(commRPT)
                    ' Listener items were written just before this call; failure items and then
                    ' the simple summary follow. Each child opens its own connection and logs its
                    ' own errors, so one failing does not stop the next.
                    SaveCommFailureItems(commRPT)
                    SaveCommSimpleSummary(commRPT)

                End Using
            Catch ex As Exception
                Dim ue As New UnexpectedExceptionHandler("SystemSave")
                ue.HandleException(ex, True)
            End Try
        End Function

        ' Saves the SimpleSumary information
        Private Sub SaveCommSimpleSummary(ByVal commRPT As CommTransmissionReport)
            Try
                ' Without a simple summary there is nothing to write, so it returns before opening
                ' a connection.
                If commRPT.SimpleSummary Is Nothing Then Return

                ' Its own connection again. It is opened below so Update runs on an open
                ' connection, and the Using block closes it.
                Using cn As New OleDb.OleDbConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    Dim qrySave As String = "INSERT INTO [CommSimpleSummaries]     (CommReportID, IsAutoSync, MainCommand, TotalFailures) VALUES     (@CommReportID, @IsAutoSync, @MainCommand, @TotalFailures)"
                    Dim smh As New OleDb.OleDbCommand(qrySave, cn)
                    smh.CommandType = CommandType.Text
                    ' Four positional parameters, added in the same order as the VALUES list.
                    For f As Integer = 0 To 3
                        Dim value As New OleDb.OleDbParameter()

                        Select Case f
                            Case 0
                                value.ParameterName = "@CommReportID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "CommReportID"

                            Case 1
                                value.ParameterName = "@IsAutoSync"
                                value.OleDbType = OleDb.OleDbType.Boolean
                                value.SourceColumn = "IsAutoSync"
                            Case 2
                                value.ParameterName = "@MainCommand"
                                value.OleDbType = OleDb.OleDbType.Char
                                value.SourceColumn = "MainCommand"
                            Case 3
                                value.ParameterName = "@TotalFailures"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "TotalFailures"
                        End Select

                        smh.Parameters.Add(value)
                    Next

                    If smh.Connection.State = ConnectionState.Closed Then
                        smh.Connection.Open()
                    End If


                    Dim cl As DataColumn
                    Dim newRow As DataRow

                    'creating the temp table for the new row
                    workTable = New DataTable("CommSimpleSummaries")

                    ' The table name set just above reaches OnRowUpdated, which does nothing for
                    ' CommSimpleSummaries. ID is local only and has no parameter.
                    cl = New DataColumn("ID", GetType(System.Int32))
                    cl.AutoIncrementSeed = (-1)
                    cl.AutoIncrementStep = (-1)
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("CommReportID", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("IsAutoSync", GetType(Boolean))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("MainCommand", GetType(String))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("TotalFailures", GetType(Int32))
                    workTable.Columns.Add(cl)

                    'dumping the info into the dataTable
                    newRow = workTable.NewRow()
                    ' CommReportID carries the ID that the identity lookup put on the report
                    ' during SaveCommReport.
                    newRow("CommReportID") = commRPT.ID
                    newRow("IsAutoSync") = commRPT.SimpleSummary.IsAutoSync
                    newRow("MainCommand") = commRPT.SimpleSummary.MainCommand
                    ' TotalFailures is the number of failure items on the report, counted here
                    ' rather than taken from the summary.
                    newRow("TotalFailures") = commRPT.CommFailures.Count
                    workTable.Rows.Add(newRow)

                    _da = New OleDb.OleDbDataAdapter
                    _da.InsertCommand = smh
                    _da.TableMappings.Add("CommSimpleSummaries", "CommSimpleSummaries")
                    _da.InsertCommand = smh
                    ' Inserts the single added row through the positional insert command;
                    ' AcceptChanges then clears its Added state.
                    _da.Update(workTable.GetChanges(DataRowState.Added))
                    workTable.AcceptChanges()
                End Using
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try

        End Sub

        ' Saves the ListenerItems
        Private Sub SaveCommListenerItems(ByVal commRPT As CommTransmissionReport)
            Try
                ' With no listener items there is nothing to insert, so it returns before opening
                ' a connection.
                If commRPT.ListenerItems.Count = 0 Then Return

                ' Ten columns and ten positional parameters; the loop below must add the
                ' parameters in this same order.
                Dim qrySave As String = "INSERT INTO [CommListenerItems]     (LocalID, CommReportID, CommMSGType, ItemTime, SiteID, ControllerID, SiteName, ControllerName, ItemText, Indentation) VALUES     (@LocalID, @CommReportID, @CommMSGType, @ItemTime, @SiteID, @ControllerID, @SiteName, @ControllerName, @ItemText, @Indentation)"
                Using cn As New OleDb.OleDbConnection(ApplicationFeaturesManager.CurrentConnectionString)

                    Dim smh As New OleDb.OleDbCommand(qrySave, cn)
                    smh.CommandType = CommandType.Text
                    For g As Integer = 0 To 9
                        Dim value As New OleDb.OleDbParameter()

                        Select Case g
                            Case 0
                                value.ParameterName = "@LocalID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "LocalID"
                            Case 1
                                value.ParameterName = "@CommReportID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "CommReportID"
                            Case 2
                                value.ParameterName = "@CommMSGType"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "CommMSGType"
                            Case 3
                                value.ParameterName = "@ItemTime"
                                value.OleDbType = OleDb.OleDbType.Date
                                value.SourceColumn = "ItemTime"
                            Case 4
                                value.ParameterName = "@SiteID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "SiteID"
                            Case 5
                                value.ParameterName = "@ControllerID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "ControllerID"
                            Case 6
                                value.ParameterName = "@SiteName"
                                value.OleDbType = OleDb.OleDbType.Char
                                value.SourceColumn = "SiteName"
                            Case 7
                                value.ParameterName = "@ControllerName"
                                value.OleDbType = OleDb.OleDbType.Char
                                value.SourceColumn = "ControllerName"
                            Case 8
                                value.ParameterName = "@ItemText"
                                value.OleDbType = OleDb.OleDbType.Char
                                value.SourceColumn = "ItemText"
                            Case 9
                                value.ParameterName = "@Indentation"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "Indentation"
                        End Select

                        smh.Parameters.Add(value)
                    Next

                    If smh.Connection.State = ConnectionState.Closed Then
                        smh.Connection.Open()
                    End If


                    'creating the temp table for the new row
                    workTable = New DataTable("CommListenerItems")

                    ' The CommListenerItems table name reaches OnRowUpdated, which does nothing
                    ' for it; the local ID column is never sent.
                    Dim cl As DataColumn

                    cl = New DataColumn("ID", GetType(System.Int32))
                    cl.AutoIncrementSeed = (-1)
                    cl.AutoIncrementStep = (-1)
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("LocalID", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("CommReportID", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("CommMSGType", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("ItemTime", GetType(System.DateTime))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("SiteID", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("ControllerID", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("SiteName", GetType(String))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("ControllerName", GetType(String))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("ItemText", GetType(String))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("Indentation", GetType(Int32))
                    workTable.Columns.Add(cl)

                    'dumping the info into the dataTable
                    Dim lid As Integer = 1
                    Dim newRow As DataRow
                    ' LocalID numbers the items in list order within this report. For example,
                    ' three items get 1, 2 and 3, and the next report starts again at 1.
                    For k As Integer = 0 To commRPT.ListenerItems.Count - 1
                        Dim temp As CommListenerItem = commRPT.ListenerItems(k)

                        newRow = workTable.NewRow()

                        newRow("LocalID") = lid
                        newRow("CommReportID") = commRPT.ID
                        newRow("CommMSGType") = temp.CommMSGType
                        newRow("ItemTime") = temp.Time
                        newRow("SiteID") = temp.SiteID
                        newRow("ControllerID") = temp.ControllerID
                        newRow("SiteName") = temp.SiteName
                        newRow("ControllerName") = temp.ControllerName
                        ' ItemText stores the item's Message, and Indentation stores its Indent.
                        newRow("ItemText") = temp.Message
                        newRow("Indentation") = temp.Indent

                        lid += 1

                        workTable.Rows.Add(newRow)
                    Next

                    _da = New OleDb.OleDbDataAdapter
                    _da.InsertCommand = smh
                    _da.TableMappings.Add("CommListenerItems", "CommListenerItems")
                    _da.InsertCommand = smh
                    ' One Update sends every added row, running the insert once per item in table
                    ' order.
                    _da.Update(workTable.GetChanges(DataRowState.Added))
                    workTable.AcceptChanges()
                End Using
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try

        End Sub

        ' Saves the FailureItems
        Private Sub SaveCommFailureItems(ByVal commRPT As CommTransmissionReport)
            Try
                ' With no failures there is nothing to insert, so it returns before opening a
                ' connection.
                If commRPT.CommFailures.Count = 0 Then Return
                Dim qrySave As String
                ' Nine columns and nine positional parameters; the loop's order must stay matched
                ' to this list.
                qrySave = "INSERT INTO [CommFailureItems]     (LocalID, CommReportID, ItemTime, Command, RootCommand, SiteID, ControllerID, SiteName, ControllerName) VALUES     (@LocalID, @CommReportID, @ItemTime, @Command, @RootCommand, @SiteID, @ControllerID, @SiteName, @ControllerName)"
                Using cn As New OleDb.OleDbConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    Dim smh As New OleDb.OleDbCommand(qrySave, cn)

                    Dim value As OleDb.OleDbParameter

                    smh.CommandType = CommandType.Text
                    For g As Integer = 0 To 8
                        value = New OleDb.OleDbParameter()

                        Select Case g
                            Case 0
                                value.ParameterName = "@LocalID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "LocalID"
                            Case 1
                                value.ParameterName = "@CommReportID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "CommReportID"
                            Case 2
                                value.ParameterName = "@ItemTime"
                                value.OleDbType = OleDb.OleDbType.Date
                                value.SourceColumn = "ItemTime"
                            Case 3
                                value.ParameterName = "@Command"
                                value.OleDbType = OleDb.OleDbType.Char
                                value.SourceColumn = "Command"
                            Case 4
                                value.ParameterName = "@RootCommand"
                                value.OleDbType = OleDb.OleDbType.Char
                                value.SourceColumn = "RootCommand"
                            Case 5
                                value.ParameterName = "@SiteID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "SiteID"
                            Case 6
                                value.ParameterName = "@ControllerID"
                                value.OleDbType = OleDb.OleDbType.Integer
                                value.SourceColumn = "ControllerID"
                            Case 7
                                value.ParameterName = "@SiteName"
                                value.OleDbType = OleDb.OleDbType.Char
                                value.SourceColumn = "SiteName"
                            Case 8
                                value.ParameterName = "@ControllerName"
                                value.OleDbType = OleDb.OleDbType.Char
                                value.SourceColumn = "ControllerName"
                        End Select

                        smh.Parameters.Add(value)
                    Next

                    If smh.Connection.State = ConnectionState.Closed Then
                        smh.Connection.Open()
                    End If

                    'creating the temp table for the new row
                    workTable = New DataTable("CommFailureItems")

                    ' The CommFailureItems table name reaches OnRowUpdated, which does nothing for
                    ' it.
                    Dim cl As DataColumn

                    cl = New DataColumn("ID", GetType(System.Int32))
                    cl.AutoIncrementSeed = (-1)
                    cl.AutoIncrementStep = (-1)
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("LocalID", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("CommReportID", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("ItemTime", GetType(System.DateTime))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("Command", GetType(String))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("RootCommand", GetType(String))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("SiteID", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("ControllerID", GetType(Int32))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("SiteName", GetType(String))
                    workTable.Columns.Add(cl)

                    cl = New DataColumn("ControllerName", GetType(String))
                    workTable.Columns.Add(cl)

                    'dumping the info into the dataTable

                    Dim lid As Integer = 1
                    Dim newRow As DataRow
                    ' Numbers failures 1 to n in list order within the report, the same way
                    ' listener items are numbered.
                    For k As Integer = 0 To commRPT.CommFailures.Count - 1
                        Dim temp As CommFailureItem = commRPT.CommFailures(k)

                        newRow = workTable.NewRow()

                        newRow("LocalID") = lid
                        newRow("CommReportID") = commRPT.ID
                        newRow("ItemTime") = temp.Time
                        newRow("Command") = temp.Command
                        ' RootCommand receives the failure's Message, while Command takes its
                        ' Command.
                        newRow("RootCommand") = temp.Message
                        newRow("SiteID") = temp.SiteID
                        newRow("ControllerID") = temp.ControllerID
                        newRow("SiteName") = temp.SiteName
                        newRow("ControllerName") = temp.ControllerName

                        lid += 1

                        workTable.Rows.Add(newRow)
                    Next

                    _da = New OleDb.OleDbDataAdapter
                    _da.InsertCommand = smh
                    _da.TableMappings.Add("CommFailureItems", "CommFailureItems")
                    _da.InsertCommand = smh
                    ' All failure rows go in one Update, each sent through the insert command.
                    _da.Update(workTable.GetChanges(DataRowState.Added))
                    workTable.AcceptChanges()

                End Using
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try

        End Sub

        ''' <summary>
        ''' Runs after each row that the adapter in _da sends. It acts only on successful inserts
        ''' into the CommReports table, where the new identity is needed for the child rows.
        ''' </summary>
        Private Sub OnRowUpdated(ByVal sender As Object, ByVal e As System.Data.OleDb.OleDbRowUpdatedEventArgs) Handles _da.RowUpdated
            Try
                ' Continue means the row was sent without error, so a failed insert never triggers
                ' the identity read.
                If e.Status = UpdateStatus.Continue Then
                    If e.StatementType = StatementType.Insert Then
                        If workTable IsNot Nothing Then
                            Select Case workTable.TableName
                                Case "CommReports"
                                    Dim qrySave As OleDb.OleDbCommand
                                    Dim tt As Object

                                    'query to get the new ID on the connection that did the insert
                                    qrySave = New OleDb.OleDbCommand("SELECT @@IDENTITY", e.Command.Connection)
                                    ' @@IDENTITY belongs to the connection that performed the
                                    ' insert. It is read on e.Command.Connection because a command
                                    ' on any other connection would not see this value.
                                    tt = qrySave.ExecuteScalar()
                                    ' The ID is stored on SystemObject.LastCommReport, converted
                                    ' with CLng. The child saves read commRPT.ID, so they pick
                                    ' this value up when commRPT is that same report.
                                    SystemObject.LastCommReport.ID = CLng(tt)
                                    qrySave.Dispose()
                                Case "CommSimpleSummaries"
                                    'NOTHING right now

                                Case "CommListenerItems"
                                    ' NOTHING right now

                                Case "CommFailureItems"
                                    'nothing right now
                            End Select
                        End If
                    End If
                End If

            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Sub

        ' Backs up the databse
        Public Shared Sub BackupDB(sourcePath As String, dbbkName As String)
            Try
                'Check to see if there is a back folder
                Dim strBkPath As String
                ' The backup folder is fixed as Bak under the Data folder of the common
                ' application data path; only the file name comes from the caller. For example,
                ' dbbkName a.bak lands at Data\Bak\a.bak.
                Dim dataFileDir As New IO.DirectoryInfo(ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data")
                strBkPath = dataFileDir.FullName & "\Bak"
                Dim srcfile As IO.FileInfo
                Dim backupFolder As New IO.DirectoryInfo(strBkPath)

                ' When the Bak folder does not exist, CreateSubdirectory makes it and returns its
                ' info, so the copy has a target folder.
                If Not backupFolder.Exists Then
                    backupFolder = dataFileDir.CreateSubdirectory("Bak")
                End If

                srcfile = New IO.FileInfo(sourcePath)
                'only copy if the source file exists
                If srcfile.Exists Then
                    Dim targetFullName As String = backupFolder.FullName & "\" & dbbkName
                    ' True overwrites any earlier backup with the same name, so only the latest
                    ' copy under that name is kept.
                    IO.File.Copy(srcfile.FullName, targetFullName, True)
                End If

            Catch ex As Exception
                ' This is a Shared method and has no errHandler field, so it logs through a
                ' handler built here.
                Dim ue As New UnexpectedExceptionHandler("cSDBAccess")
                ue.HandleException(ex, True)
            End Try
        End Sub

        ''' <summary>
        ''' Prepares text for a quoted SQL literal by doubling each single quote; callers then wrap
        ''' the result in quotes. For example, it's becomes it''s, which the database stores as
        ''' it's. Empty or Nothing input returns an empty string, because Len of Nothing is 0.
        ''' </summary>
        Public Shared Function ReplaceSingleQuote(ByVal strValue As String) As String
            If Len(strValue) > 0 Then
                ReplaceSingleQuote = Replace(strValue, "'", "''")
            Else
                ReplaceSingleQuote = ""
            End If
        End Function

        ''' <summary>
        ''' Checks the same preconditions as SaveDB, a model and a connection, and returns True only
        ''' when both are set.
        ''' </summary>
        Public Function SaveDBSmarter() As Boolean
            Try
                If SystemObject Is Nothing Then Exit Function
                If dbConnection Is Nothing Then Exit Function

                SaveDBSmarter = True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Function

        Public Function SaveSitesSmarter(ByVal ds As DataStatus_e) As Boolean
            Dim s As IMSCore.CoreFramework.SiteBase
            Dim com As System.Data.OleDb.OleDbCommand
            Dim sqlUpdate As String
            Dim cn As OleDbConnection
            Dim Values(14) As String
            Dim valuesString As String
            Dim para As OleDb.OleDbParameter

            Try
                cn = New System.Data.OleDb.OleDbConnection(ApplicationFeaturesManager.CurrentConnectionString)
                Using cn
                    For Each s In imsSystem.SystemSites
                        ' Add it!
                        Select Case ds
                            Case DataStatus_e.added_e
                                If s.DataStatus = DataStatus_e.added_e Then
                                    com = New System.Data.OleDb.OleDbCommand
                                    com.CommandType = CommandType.Text
                                    com.Connection = cn

                                    para = New OleDb.OleDbParameter("@LocalID", OleDb.OleDbType.Integer, 0, "LocalID")
                                    com.Parameters.Add(para)
                                    para = New OleDb.OleDbParameter("@SystemID", OleDb.OleDbType.Integer, 0, "SystemID")
                                    com.Parameters.Add(para)

                                    Values(0) = -1
                                    Values(1) = s.LocalID
                                    Values(2) = s.SystemID
                                    Values(3) = "'" & ReplaceSingleQuote(s.SiteName) & "'"
                                    Values(4) = s.RFID
                                    Values(5) = "'" & ReplaceSingleQuote(s.Description) & "'"
                                    Values(6) = s.MaxWaterFlow
                                    Values(7) = s.WaterFlowUnits
                                    Values(8) = s.CommType
                                    Values(9) = "'" & ReplaceSingleQuote(s.PhoneNumber) & "'"
                                    Values(10) = s.RepairFlag
                                    Values(11) = "'" & ReplaceSingleQuote(s.DamagedDate) & "'"
                                    Values(12) = "'" & ReplaceSingleQuote(s.DamagedTime) & "'"
                                    Values(13) = s.StartFlag
                                    ' Site type is 1 for SiteACC sites and 0 otherwise, the same
                                    ' flag SaveAllSites writes to SiteType.
                                    If TypeOf s Is IMSCore.CoreFramework.SiteACC Then
                                        Values(14) = 1
                                    Else
                                        Values(14) = 0
                                    End If

                                    valuesString = Join(Values, ", ")
                                    sqlUpdate = "INSERT INTO [Locations] ([LocationID], [LocalID], [SystemID], [LocationName], " _
                                                       & "[RFID], [Description],[WaterFlow], [WaterFlowUnits], [CommType], [PhoneNumber]," _
                                                       & "[RepairFlag], [DamagedDate], [DamagedTime], [StartFlag], [SiteType]) " _
                                                       & " VALUES (" & valuesString & ")"

                                End If
                            Case DataStatus_e.deleted_e
                                If s.DataStatus = DataStatus_e.deleted_e Then
                                End If
                            Case DataStatus_e.changed_e
                                If s.DataStatus = DataStatus_e.changed_e Then

                                End If
                        End Select
                    Next

                End Using

            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try

        End Function

        Public Function SaveControllersSmarter(ByVal ds As DataStatus_e) As Boolean
            Try


            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Function

        Public Function SaveDB() As Boolean
            Try
                ' Returns False without touching the database when either the model or the
                ' connection is Nothing.
                If SystemObject Is Nothing Then Exit Function
                If dbConnection Is Nothing Then Exit Function

                ' Cleared on each call, because the field outlives an earlier failed save.
                saveFailed = False
                ' The connection must already be open. The transaction covers every command passed
                ' to AttachTransaction until the Commit or Rollback below.
                saveTransaction = dbConnection.BeginTransaction()

                ' Runs the steps strictly in order and stops at the first one that returns False:
                ' system info, controllers, sites, off dates, then notes. Each step deletes and
                ' rewrites its own tables, so a later failure must also undo the earlier steps'
                ' deletes, which the shared transaction does.
                If SaveSystemInfo() Then
                    If SaveControllerData() Then
                        If SaveAllSites() Then
                            If SaveOffDates() Then
                                If Not SaveNotes() Then saveFailed = True
                            Else
                                saveFailed = True
                            End If
                        Else
                            saveFailed = True
                        End If
                    Else
                        saveFailed = True
                    End If
                Else
                    saveFailed = True
                End If

                ' Any failed step rolls back the work done under the transaction and reports False
                ' to the caller.
                If saveFailed Then
                    saveTransaction.Rollback()
                    Return False
                End If

                ' Commit runs only after all five steps have returned True.
                saveTransaction.Commit()
                Return True

            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Function

        Private Sub AttachTransaction(ByVal com As OleDbCommand)
            Try
                ' With no transaction open, as when called outside SaveDB, the command runs on its
                ' own. Inside SaveDB, OleDb requires commands on the transacted connection to
                ' carry the transaction, so each helper calls this before executing.
                If saveTransaction IsNot Nothing Then
                    com.Transaction = saveTransaction
                End If
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Sub

        Public Function SaveSystemInfo() As Boolean
            Try
                ' Starts as True and becomes False only in the Catch. The window save at the end
                ' logs its own errors and cannot change this result.
                SaveSystemInfo = True
                Dim s As String
                Dim com As OleDbCommand
                Dim com2 As OleDbCommand
                Dim sql As String

                Dim tempcon As OleDbConnection = dbConnection
                com = New OleDbCommand()
                ' The transaction is attached once, and com is reused for the later deletes and
                ' SystemValues inserts, keeping all of them in the same transaction.
                AttachTransaction(com)

                'Clear the information from the systems table.
                'there is only one row in this table the row should have no index
                sql = "delete from systems"
                com.Connection = dbConnection
                com.CommandText = sql
                ' Clears the systems table first, so after the insert below it holds just this
                ' system's row.
                dbHelper.DBExecuteSQL(dbConnection, com, False)

                ' Built as literal SQL text: numeric fields go through CInt, and text fields
                ' through ReplaceSingleQuote inside single quotes. The column list and the value
                ' list each have twenty-one entries in the same order, so a new column must go at
                ' the same position in both. BaseUnitPort receives CCCPort.
                s = "INSERT INTO [SYSTEMS] (SystemID," &
                    "SystemName," &
                    "BaseUnitPort," &
                    "ModemPort," &
                    "SyncPeriod," &
                    "SyncStartTime," &
                    "LastSyncDate," &
                    "LastSyncTime," &
                    "SpecialistName," &
                    "SpecialistAccount," &
                    "SpecialistAddress," &
                    "SpecialistPhone," &
                    "SpecialistFax," &
                    "SpecialistEmail," &
                    "AccHardwirePort," &
                    "AlarmSyncPeriod," &
                    "AlarmSyncStartTime," &
                    "LastAlarmSyncDate," &
                    "LastAlarmSyncTime," &
                    "BackupTime," &
                    "WaterFlowUnit) " &
                    " VALUES (" & imsSystem.SystemID &
                    ",'" & ReplaceSingleQuote(imsSystem.SystemName) &
                    "'," & CInt(imsSystem.CCCPort) &
                    "," & CInt(imsSystem.ModemPort) &
                    "," & CInt(imsSystem.SyncInterval) &
                    ",'" & ReplaceSingleQuote(imsSystem.SyncStartTime) &
                    "','" & ReplaceSingleQuote(imsSystem.LastSyncDate) &
                    "','" & ReplaceSingleQuote(imsSystem.LastSyncTime) &
                    "','" & ReplaceSingleQuote(imsSystem.SpecialistName) &
                    "','" & ReplaceSingleQuote(imsSystem.SpecialistAccount) &
                    "','" & ReplaceSingleQuote(imsSystem.SpecialistAddress) &
                    "','" & ReplaceSingleQuote(imsSystem.SpecialistPhone) &
                    "','" & ReplaceSingleQuote(imsSystem.SpecialistFax) &
                    "','" & ReplaceSingleQuote(imsSystem.SpecialistEMail) &
                    "'," & CInt(imsSystem.ACCHardwirePort) &
                    "," & CInt(imsSystem.AlarmSyncInterval) &
                    ",'" & ReplaceSingleQuote(imsSystem.AlarmSyncStartTime) &
                    "','" & ReplaceSingleQuote(imsSystem.LastAlarmSyncDate) &
                    "','" & ReplaceSingleQuote(imsSystem.LastAlarmSyncTime) &
                    "','" & ReplaceSingleQuote(imsSystem.BackupTime) &
                    "'," & CInt(imsSystem.WaterFlowUnit) &
                    ")"

                ' A second command carries the insert, with the transaction attached separately.
                com2 = New OleDbCommand(s)
                AttachTransaction(com2)

                com2.CommandType = CommandType.Text
                com2.Connection = Connection

                dbHelper.DBExecuteSQL(dbConnection, com2, False)



                ' Ok this section saves this info to the systems values 
                ' this will somehow migrate to the systems table in all versions since 7

                sql = "delete from systemvalues where itemkey <> 'DBVERSION'"
                ' The delete keeps the DBVERSION row while clearing the other system values, so
                ' the stored version marker survives the save.
                com.Connection = tempcon
                com.CommandText = sql
                dbHelper.DBExecuteSQL(tempcon, com, False)

                com.Connection = tempcon
                'Water cost
                s = "INSERT into [SystemValues] (ItemKey,ItemValue)  VALUES ('WaterCost'," & imsSystem.WaterCost & ")"
                ' Each value becomes one key/value row, with the number concatenated unquoted into
                ' the text.
                com.CommandText = s
                dbHelper.DBExecuteSQL(tempcon, com, False)

                'Water cost/unit
                s = "INSERT into [SystemValues] (ItemKey,ItemValue)  VALUES ('WaterCostUnitSize'," & imsSystem.WaterCostUnitSize & ")"
                com.CommandText = s
                dbHelper.DBExecuteSQL(tempcon, com, False)

                'Resolution
                s = "INSERT into [SystemValues] (ItemKey,ItemValue)  VALUES ('ACCRuntimeResolution'," & CInt(imsSystem.ACCRuntimeResolution) & ")"

                ' The resolution is stored as its integer value through CInt.
                com.CommandText = s
                dbHelper.DBExecuteSQL(tempcon, com, False)

                ' Removes only the system-level non-water windows, device type 0, before
                ' SaveSystemWaterWindow writes them again. Controller and site windows are cleared
                ' by device type in their own steps.
                sql = "delete from NonWaterWindows where deviceType = 0"
                com.Connection = tempcon
                com.CommandText = sql
                dbHelper.DBExecuteSQL(tempcon, com, False)


                ' Errors inside the window save are logged there and not rethrown, so they do not
                ' make this step return False.
                SaveSystemWaterWindow()

            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        Public Function SaveControllerDataNew() As Boolean
            Try
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Saves all of the data for the controllers
        ' Clears out the controller tables first
        Public Function SaveControllerData() As Boolean
            Try
                Dim com2 As OleDbCommand
                Dim sql As String

                Dim site2 As IMSCore.CoreFramework.SiteBase
                Dim currentCtrl As IMSCore.CoreFramework.ControllerBase

                com2 = New OleDbCommand()
                ' This one command, with the transaction attached, runs all the deletes. It is
                ' then passed to SaveBController, SaveACCController and SaveFlowMeter, so their
                ' inserts share the transaction too.
                AttachTransaction(com2)

                ' The controller tables are all cleared before any insert, so the whole controller
                ' tree is rewritten from the model. Rows that exist only in the database are gone
                ' once SaveDB commits.
                sql = "delete from runtimes"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from runtimesSSGs"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from starttimes"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from events"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from programs"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from alarms"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from stations"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from controllers"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                'clear out the controller non water windows
                sql = "delete from nonwaterwindows where deviceType = 2"
                ' Only controller windows, device type 2, are removed here; SaveSystemInfo and
                ' SaveAllSites handle system and site windows.
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                ' wont need all but for now we will nuke all of the ACC tables.
                sql = "delete from ACCNonWaterWindows"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from ssgs"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from ssgmembers"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from custommanuals"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from custommanualevents"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from accsensors"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from accsensorresponses"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                sql = "delete from flowmeters"
                com2.Connection = Connection
                com2.CommandText = sql
                dbHelper.DBExecuteSQL(Connection, com2, False)

                nextLocalID = 1
                ' Walks each controller of each site in model order. The first helper that returns
                ' False makes this return False, which SaveDB turns into a rollback.
                For Each site2 In SystemObject.SystemSites
                    For Each currentCtrl In site2.SiteControllers

                        ' B and ACC controllers write differently built CONTROLLERS rows. A
                        ' controller of neither type gets no controller row, but its programs,
                        ' alarms, stations and windows are still written below.
                        If TypeOf currentCtrl Is CoreFramework.BController Then
                            'NOTE: This type is a B controller.
                            If SaveBController(com2, CType(currentCtrl, CoreFramework.BController)) = False Then

                                Return False
                            End If
                        ElseIf TypeOf currentCtrl Is CoreFramework.ACCController Then
                            If SaveACCController(com2, CType(currentCtrl, CoreFramework.ACCController)) = False Then
                                Return False
                            End If
                            ' Only ACC controllers get a flow meter row; SaveFlowMeter returns
                            ' True when the controller has no flow meter.
                            If SaveFlowMeter(com2, CType(currentCtrl, CoreFramework.ACCController)) = False Then
                                Return False
                            End If
                        End If

                        ' Programs, alarms, stations and windows are written for each controller
                        ' after its controller row.
                        If SavePrograms(currentCtrl) = False Then Return False
                        If SaveAlarms(currentCtrl) = False Then Return False
                        If SaveStations(currentCtrl) = False Then Return False
                        If SaveControllerNonWaterWindows(currentCtrl) = False Then Return False

                        ' ACC-only parts follow, parent before child: SSGs before their members,
                        ' manuals before their events, sensors before their responses.
                        If TypeOf currentCtrl Is CoreFramework.ACCController Then
                            If SaveSSGs(CType(currentCtrl, CoreFramework.ACCController)) = False Then Return False
                            If SaveSSGMembers(CType(currentCtrl, CoreFramework.ACCController)) = False Then Return False
                            If SaveCustomManuals(CType(currentCtrl, CoreFramework.ACCController)) = False Then Return False
                            If SaveCustomManualEvents(CType(currentCtrl, CoreFramework.ACCController)) = False Then Return False
                            If SaveSensors(CType(currentCtrl, CoreFramework.ACCController)) = False Then Return False
                            If SaveSensorResponses(CType(currentCtrl, CoreFramework.ACCController)) = False Then Return False
                        End If
                    Next
                Next


                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Save the sensor responses for the ACC
        Private Function SaveSensorResponses(ByVal c4 As CoreFramework.ACCController) As Boolean
            Try
                Dim interS As String
                ' Eight slots in column order. Each response overwrites all eight before Join, so
                ' no value carries over from one response to the next.
                Dim sqlTempRow() As Object = {0, 0, 0, 0, 0, 0, 0, 0}
                Dim com As OleDbCommand

                Dim sensorReposonse As IMSCore.CoreFramework.SensorACC
                Dim sensorResp As IMSCore.CoreFramework.ACCSensorResponse

                ' Responses are nested under each sensor, so a controller with no sensors writes
                ' none.
                For Each sensorReposonse In c4.Sensors
                    For Each sensorResp In sensorReposonse.SensorResponses
                        sqlTempRow(0) = sensorResp.ID
                        sqlTempRow(1) = sensorResp.LocalID
                        sqlTempRow(2) = sensorResp.ControllerID
                        sqlTempRow(3) = sensorResp.SensorInput
                        sqlTempRow(4) = sensorResp.ProgramID
                        sqlTempRow(5) = sensorResp.SiteResponse
                        sqlTempRow(6) = sensorResp.ControllerResponse
                        sqlTempRow(7) = sensorResp.ProgramResponse

                        ' Join turns the slots into one comma-separated list in slot order, for
                        ' example 7, 2, 3, ... inside VALUES. Slot order must therefore match the
                        ' column list.
                        interS = Join(sqlTempRow, ", ")
                        Dim query As String = "INSERT INTO [ACCSensorResponses] " _
                                         & "([ACCSensorResponseID], [LocalID], [ControllerID], [SensorInput], [ProgramNumber], " _
                                         & "[SiteResponse], [ControllerResponseMode], [ProgramResponse]) " _
                                         & " VALUES (" & interS & ")"

                        ' A new command for each row, each given the transaction.
                        com = New System.Data.OleDb.OleDbCommand()
                        com.Connection = Connection
                        AttachTransaction(com)
                        com.CommandText = query
                        dbHelper.DBExecuteSQL(Connection, com, False)
                    Next
                Next
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Stores the sensors in the ACC
        Private Function SaveSensors(ByVal c3 As CoreFramework.ACCController) As Boolean
            Try
                Dim interS As String
                ' Twelve slots, one for each column in the insert below.
                Dim sqlTempRow(11) As Object
                Dim com As OleDbCommand
                Dim sensorE As CoreFramework.SensorACC

                For Each sensorE In c3.Sensors
                    sqlTempRow(0) = sensorE.SensorID
                    ' ControllerID comes from the sensor's own Controller reference; SensorNumber
                    ' fills the LocalID column.
                    sqlTempRow(1) = sensorE.Controller.ControllerID
                    sqlTempRow(2) = sensorE.SensorNumber
                    sqlTempRow(3) = sensorE.SensorType

                    sqlTempRow(4) = sensorE.SensorResponse
                    sqlTempRow(5) = sensorE.SensorTriggerDelay
                    sqlTempRow(6) = sensorE.SensorShutdownTime
                    ' The name is the only text value, quoted with single quotes doubled; the
                    ' other values are written as their plain text.
                    sqlTempRow(7) = "'" & ReplaceSingleQuote(sensorE.SensorName) & "'"
                    sqlTempRow(8) = sensorE.SensorLocation
                    sqlTempRow(9) = sensorE.Address
                    sqlTempRow(10) = sensorE.DOM_ID

                    ' Port is stored as the SensorPort_e value: A when IsPortA is True, otherwise
                    ' B.
                    If sensorE.IsPortA Then
                        sqlTempRow(11) = SensorPort_e.A
                    Else
                        sqlTempRow(11) = SensorPort_e.B
                    End If

                    interS = Join(sqlTempRow, ", ")
                    Dim query As String = "INSERT INTO [ACCSensors] " _
                                         & " ([SensorID], [ControllerID], [LocalID], [SensorType], [SensorResponse], [SensorTriggerDelay], " _
                                         & "[SensorShutdownTime], [SensorName], [SensorLocation], [Address], [DomId],[Port]) " _
                                         & " VALUES (" & interS & ") "

                    com = New System.Data.OleDb.OleDbCommand()
                    com.Connection = Connection
                    com.CommandText = query
                    AttachTransaction(com)
                    dbHelper.DBExecuteSQL(Connection, com, False)
                Next

                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Saves the custom manual events that happen
        Private Function SaveCustomManualEvents(ByVal cX As CoreFramework.ACCController) As Boolean
            Try
                Dim sqlTempRow(5) As Object
                Dim objArr As CoreFramework.CustomManual
                Dim i As Integer
                Dim interS As String
                Dim com As OleDbCommand
                Dim custEvent As CoreFramework.CustomManualEvent

                'store all the manual events in the cx.
                sqlTempRow(0) = 0 'Blank EventID.
                ' These starting values are replaced for each event written and only give the row
                ' its initial shape.
                sqlTempRow(1) = 1 'Application assigned Event ID.
                sqlTempRow(2) = 0
                sqlTempRow(3) = 0
                sqlTempRow(4) = 1
                sqlTempRow(5) = 1
                i = 1 ' start a LocalID with 1.
                For Each objArr In cX.CustomManualList
                    ' Local numbering restarts at 1 for each manual. For example, a manual with
                    ' three events gives them 1, 2 and 3, and the next manual's events start again
                    ' at 1.
                    i = 1
                    For Each custEvent In objArr.CustomManualEvents
                        sqlTempRow(0) = custEvent.EventID
                        ' The number is also written back to the event object, so the in-memory
                        ' LocalID matches the saved row.
                        custEvent.LocalID = i
                        sqlTempRow(1) = i
                        i += 1
                        sqlTempRow(2) = objArr.ID
                        ' An event without a station device is saved with StationID 0 and SSGID 0.
                        If custEvent.StationDevice Is Nothing Then
                            sqlTempRow(3) = 0
                            sqlTempRow(4) = 0
                        Else
                            sqlTempRow(3) = custEvent.StationDevice.StationID
                            sqlTempRow(4) = custEvent.StationDevice.SSGID
                        End If

                        sqlTempRow(5) = custEvent.Runtime
                        interS = Join(sqlTempRow, ", ")
                        Dim query As String = "INSERT INTO [CustomManualEvents] " _
                                             & " ([EventID], [LocalID], [CustomManualID], [StationID], [SSGID], [Runtime]) " _
                                             & " VALUES (" & interS & ")"
                        com = New System.Data.OleDb.OleDbCommand()
                        com.Connection = Connection
                        com.CommandText = query
                        AttachTransaction(com)
                        dbHelper.DBExecuteSQL(Connection, com, False)
                    Next
                Next
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Save the manuals in the controller
        Private Function SaveCustomManuals(ByVal cX As CoreFramework.ACCController) As Boolean
            Try
                Dim sqlTempRow(4) As Object
                Dim objArr As CoreFramework.CustomManual
                Dim interS As String
                Dim com As OleDbCommand

                'store the custom manuals.
                sqlTempRow(0) = 0
                ' Starting values only; each manual overwrites every slot.
                sqlTempRow(1) = 0
                sqlTempRow(2) = "''"
                sqlTempRow(3) = 0
                sqlTempRow(4) = 0
                For Each objArr In cX.CustomManualList
                    sqlTempRow(0) = objArr.ID
                    sqlTempRow(1) = objArr.LocalID
                    sqlTempRow(2) = "'" & ReplaceSingleQuote(objArr.Name) & "'"
                    ' ControllerID comes from the manual's own Controller reference.
                    sqlTempRow(3) = objArr.Controller.ControllerID
                    ' The flag is written as 1 or 0, not as True or False.
                    If objArr.UseStationCycleAndSoak Then
                        sqlTempRow(4) = 1  'True
                    Else
                        sqlTempRow(4) = 0  'False
                    End If

                    interS = Join(sqlTempRow, ", ")
                    Dim query As String = "INSERT INTO [CustomManuals] " _
                                         & " ([CustomManualID], [LocalID], [Name], [ControllerID], [UseStationCycleAndSoak]) " _
                                         & " VALUES (" & interS & ")"

                    com = New System.Data.OleDb.OleDbCommand()
                    com.Connection = Connection
                    com.CommandText = query
                    AttachTransaction(com)
                    dbHelper.DBExecuteSQL(Connection, com, False)
                Next
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Store the SSG members in the controller
        Private Function SaveSSGMembers(ByVal c As CoreFramework.ACCController) As Boolean
            Try
                Dim interS As String
                Dim sqlTempRow(3) As Object
                Dim com As OleDbCommand
                Dim mySSG As CoreFramework.SSG
                Dim sta As CoreFramework.StationACC

                For Each mySSG In c.SSGList

                    ' Each SSG enumerates its member stations. Each station gets one row linking
                    ' it to the SSG and to the SSG's controller, keyed by the station's
                    ' SSGMemberID.
                    For Each sta In mySSG
                        sqlTempRow(0) = sta.SSGMemberID
                        sqlTempRow(1) = mySSG.SSGID
                        sqlTempRow(2) = sta.StationID
                        sqlTempRow(3) = mySSG.ControllerID

                        interS = Join(sqlTempRow, ", ")
                        Dim query As String = "INSERT INTO [SSGMembers] " _
                                             & " ([SSGMemberID], [SSGID], [StationID], [ControllerID]) " _
                                             & " VALUES (" & interS & ")"

                        com = New System.Data.OleDb.OleDbCommand()
                        com.Connection = Connection
                        com.CommandText = query
                        AttachTransaction(com)
                        dbHelper.DBExecuteSQL(Connection, com, False)
                    Next
                Next
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Stores the ssg info for the controller
        Private Function SaveSSGs(ByVal c2 As CoreFramework.ACCController) As Boolean
            Try
                Dim interS As String
                ' Thirteen slots for the thirteen columns. FLOW takes WaterFlow, WaterFlowUnits
                ' takes WaterFlowSetting, DecPF takes DecoderPowerFactor, Delay takes
                ' FlowAlarmDelay, and Limit takes FlowLimitPercentage.
                Dim sqlTempRow(12) As Object
                Dim com As OleDbCommand
                Dim mySSG As CoreFramework.SSG
                'store all the ssgs.
                For Each mySSG In c2.SSGList
                    sqlTempRow(0) = mySSG.SSGID
                    sqlTempRow(1) = mySSG.LocalID
                    sqlTempRow(2) = mySSG.ControllerID
                    sqlTempRow(3) = mySSG.WaterFlow
                    sqlTempRow(4) = "'" & ReplaceSingleQuote(mySSG.Name) & "'"
                    sqlTempRow(5) = mySSG.WaterFlowSetting
                    sqlTempRow(6) = mySSG.CycleTime
                    sqlTempRow(7) = mySSG.SoakTime
                    sqlTempRow(8) = mySSG.DecoderPowerFactor
                    sqlTempRow(9) = mySSG.FlowAlarmDelay
                    sqlTempRow(10) = mySSG.FlowLimitPercentage
                    sqlTempRow(11) = mySSG.MasterValve2
                    sqlTempRow(12) = mySSG.MasterValve

                    interS = Join(sqlTempRow, ", ")
                    Dim query As String = "INSERT INTO [SSGS] " _
                                         & "([SSGID], [LocalID], [ControllerID], [FLOW], [SSGName], [WaterFlowUnits]," _
                                         & " [CycleTime], [SoakTime], [DecPF], [Delay], [Limit], [MV2], [MasterValve]) " _
                                         & " VALUES (" & interS & ")"

                    com = New System.Data.OleDb.OleDbCommand()
                    com.Connection = Connection

                    com.CommandText = query
                    AttachTransaction(com)
                    dbHelper.DBExecuteSQL(Connection, com, False)

                Next
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Updates a controllers times
        Public Sub SilentSaveAlarmUpdateTime(iCtlrID As Integer, iLocID As Integer, timeVal As DateTime)
            Dim com As New OleDbCommand
            ' Attaches the transaction held in the field, if any; otherwise the updates run on
            ' their own.
            AttachTransaction(com)
            Dim caption As String
            Try
                ' Both updatedate and updatetime receive the full timestamp text in the sortable
                ' pattern, only on the controller row matching both IDs. No row changes when the
                ' pair matches nothing.
                caption = "update controllers set updatedate = '" & Format(timeVal, Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' where controllerid = " & iCtlrID & " and locationid = " & iLocID
                com.Connection = Connection
                com.CommandText = caption
                dbHelper.DBExecuteSQL(dbConnection, com, False)

                caption = "update controllers set updatetime = '" & Format(timeVal, Thread.CurrentThread.CurrentUICulture.DateTimeFormat.SortableDateTimePattern) & "' where controllerid = " & iCtlrID & " and locationid = " & iLocID
                com.CommandText = caption
                dbHelper.DBExecuteSQL(dbConnection, com, False)
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try

        End Sub

        ' Save the flow meter data to the dbase
        Private Function SaveFlowMeter(ByVal com2 As OleDbCommand, ByVal dev As CoreFramework.ACCController) As Boolean
            Try
                Dim myFlowMeter As CoreFramework.FlowMeter
                Dim comment As String
                Dim s As String

                ' Set before the Nothing check, so a controller without a flow meter counts as
                ' success.
                SaveFlowMeter = True
                Dim dataRow(8) As Object
                myFlowMeter = dev.FlowMeter
                If myFlowMeter Is Nothing Then Exit Function

                ' LocalID is fixed at 1, since each controller supplies at most one flow meter
                ' through its FlowMeter property.
                dataRow(0) = 1
                dataRow(1) = "'" & ReplaceSingleQuote(myFlowMeter.FlowMeterName) & "'"
                dataRow(2) = myFlowMeter.Controller.ControllerID
                dataRow(3) = myFlowMeter.FlowMeterType
                dataRow(4) = myFlowMeter.PipeSize
                dataRow(5) = myFlowMeter.Delay
                dataRow(6) = myFlowMeter.Address
                dataRow(7) = myFlowMeter.DomID
                dataRow(8) = myFlowMeter.SensorLocation

                s = Join(dataRow, ", ")

                comment = "INSERT INTO [FLOWMETERS] ([LocalID], [FlowMeterName], [ControllerID], [FlowMeterType], [PipeSize], " _
                    & "[Delay],[Address],[DomId],[SensorLocation]) " _
                    & " VALUES (" & s & ")"

                ' Runs on the command SaveControllerData passed in, which already carries the
                ' transaction.
                com2.Connection = Connection
                com2.CommandText = comment
                dbHelper.DBExecuteSQL(Connection, com2, False)
                SaveFlowMeter = True

            Catch ex As Exception
                errHandler.HandleException(ex, True)
                SaveFlowMeter = False
            End Try
        End Function

        ' Saves an ACC controller
        Private Function SaveACCController(ByVal com2 As OleDbCommand, ByVal dev As CoreFramework.ACCController) As Boolean
            Try
                Dim valueString As String
                Dim valueArray() As Object
                Dim mySSGAssignments As Integer
                Dim comment As String

                'note: 
                'if changes are made to variable insertion order, update the number of 
                'values in this redim.
                SaveACCController = True
                ' This count is written to the MaxRunningPrograms column.
                mySSGAssignments = dev.SmartStackProgrammableStations

                com2.Connection = Connection
                ' Fifty-four slots, indexes 0 to 53, one for each column in the insert below.
                ' Adding a column means growing this array and placing the value at the matching
                ' position in both the array and the column list.
                ReDim valueArray(53)
                valueArray(0) = dev.ControllerID
                valueArray(1) = dev.LocalID
                valueArray(2) = dev.Site.SiteID
                valueArray(3) = "'" & ReplaceSingleQuote(dev.ControllerName) & "'"
                valueArray(4) = "'" & ReplaceSingleQuote(dev.Description) & "'"
                valueArray(5) = dev.ControllerType
                valueArray(6) = dev.StationList.Count
                valueArray(7) = dev.MaxWaterFlow
                valueArray(8) = dev.WaterFlowUnits


                ' The first three sensors fill the Sensor1 to Sensor3 columns. Because index 3 is
                ' read further down, Sensors must hold at least four entries; otherwise the
                ' exception makes this return False and SaveDB rolls back.
                valueArray(9) = dev.Sensors(0).SensorResponse
                valueArray(10) = dev.Sensors(0).SensorType
                valueArray(11) = dev.Sensors(0).SensorTriggerDelay
                valueArray(12) = dev.Sensors(0).SensorShutdownTime


                valueArray(13) = dev.Sensors(1).SensorResponse
                valueArray(14) = dev.Sensors(1).SensorType
                valueArray(15) = dev.Sensors(1).SensorTriggerDelay
                valueArray(16) = dev.Sensors(1).SensorShutdownTime

                valueArray(17) = dev.Sensors(2).SensorResponse
                valueArray(18) = dev.Sensors(2).SensorType
                valueArray(19) = dev.Sensors(2).SensorTriggerDelay
                valueArray(20) = dev.Sensors(2).SensorShutdownTime

                valueArray(21) = dev.SeasonAdjust
                valueArray(22) = dev.ValveDelay
                valueArray(23) = False ' why hard code to false.. it was taken out of the ACC a long time ago..


                'We dont kill an acc controller.. this should be set to Null
                valueArray(24) = "NULL"
                ' The text NULL stays unquoted after Join, so DamagedDate and DamagedTime are
                ' stored as database nulls.
                valueArray(25) = "NULL"
                valueArray(26) = dev.PowerState


                valueArray(27) = dev.RainOffDays
                ' Empty dates and times become NULL, and other values become quoted literals,
                ' through NullIfEmpty.
                valueArray(28) = NullIfEmpty(dev.OffDate)
                valueArray(29) = NullIfEmpty(dev.UpdateDate)
                valueArray(30) = NullIfEmpty(dev.UpdateTime)

                ' KillFlag False, ModifiedFlag True and NewICCFlag False are fixed for each ACC
                ' controller row.
                valueArray(31) = False
                valueArray(32) = True
                valueArray(33) = False


                'ACC Only
                valueArray(34) = dev.ControllerMode

                valueArray(35) = mySSGAssignments

                ' The fourth sensor comes after ACCMode and MaxRunningPrograms, matching where the
                ' Sensor4 columns sit in the list.
                valueArray(36) = dev.Sensors(3).SensorResponse
                valueArray(37) = dev.Sensors(3).SensorType
                valueArray(38) = dev.Sensors(3).SensorTriggerDelay
                valueArray(39) = dev.Sensors(3).SensorShutdownTime

                valueArray(40) = dev.SmartstackSSGMode

                valueArray(41) = dev.PMV1SettingType
                valueArray(42) = dev.PMV2SettingType
                valueArray(43) = dev.ControllerAddress
                valueArray(44) = dev.IsMasterController
                valueArray(45) = dev.PMV1LocationType
                valueArray(46) = dev.PMV2LocationType
                ' The four contact lines and the retrieval time are quoted text; ContactInfo must
                ' have indexes 0 to 3.
                valueArray(47) = "'" & ReplaceSingleQuote(dev.ContactInfo(0)) & "'"
                valueArray(48) = "'" & ReplaceSingleQuote(dev.ContactInfo(1)) & "'"
                valueArray(49) = "'" & ReplaceSingleQuote(dev.ContactInfo(2)) & "'"
                valueArray(50) = "'" & ReplaceSingleQuote(dev.ContactInfo(3)) & "'"
                valueArray(51) = "'" & ReplaceSingleQuote(dev.RetrievalTime) & "'"
                valueArray(52) = dev.UseDaylightSavings
                valueArray(53) = dev.CommEnabled

                valueString = Join(valueArray, ", ")
                ' Same column list as SaveBController, so both controller kinds fill one
                ' CONTROLLERS layout.
                comment = "INSERT INTO [CONTROLLERS] ([ControllerID], [LocalID], [LocationID], [ControllerName], " _
                & "[Description], [Type], [NumberOfStations], [WaterFlow], [WaterFlowUnits], " _
                & "[Sensor1Response], [Sensor1Type], [Sensor1TriggerDelay], [Sensor1ShutdownTime], " _
                & "[Sensor2Response], [Sensor2Type], [Sensor2TriggerDelay], [Sensor2ShutdownTime], " _
                & "[Sensor3Response], [Sensor3Type], [Sensor3TriggerDelay], [Sensor3ShutdownTime], " _
                & "[SeasonAdjust], [ValveDelay], [RepairFlag], [DamagedDate], [DamagedTime], [PowerState], [RainOffDays], " _
                & "[OffDate], [UpdateDate], [UpdateTime], [KillFlag], [ModifiedFlag], [NewICCFlag], [ACCMode], " _
                & "[MaxRunningPrograms], [Sensor4Response], [Sensor4Type], [Sensor4TriggerDelay],[Sensor4ShutdownTime], " _
                & "[SmartStackSSGMode], [PMV1SettingType], [PMV2SettingType],[ControllerAddress],[IsMasterACC],[PMV1LocationType]," _
                & "[PMV2LocationType],[ContactInfo1],[ContactInfo2],[ContactInfo3],[ContactInfo4],[RetrievedTime],[UseDaylightSavingsTime],[CommEnabled]) " _
                & " VALUES (" & valueString & ")"

                com2.CommandText = comment
                dbHelper.DBExecuteSQL(Connection, com2, False)
                SaveACCController = True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                SaveACCController = False
            End Try
        End Function

        ' This function replaces any empty string values with "NULL" for all
        ' SQL functions
        '25OCT07
        '  This function isn't necessary most times. The acsess database will handle nulls in character fields properly.
        '  we need to replace "''" with "NULL" for numeric fields and date/time/date+time fields.
        Private Function NullIfEmpty(ByVal a As Object) As Object
            Try
                ' Returns SQL-ready text: the unquoted word NULL for Nothing or an empty value,
                ' otherwise the value in single quotes with inner quotes doubled. Example: an
                ' empty OffDate gives NULL, while 3:15 PM gives '3:15 PM'.
                If a Is Nothing Then
                    'number formats must be passed in here as strings
                    'because if they are passed as actual numbers they will throw an exception.
                    Return "NULL"
                ElseIf a.ToString = "" Then
                    'returning the string representation of a number is critical.if passed as an actual number it will throw an exception.
                    Return "NULL"
                Else
                    Return "'" & ReplaceSingleQuote(CStr(a)) & "'"
                End If

            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try

        End Function

        ' Saves a B controller
        Private Function SaveBController(ByVal com2 As OleDbCommand, ByVal c As CoreFramework.BController) As Boolean
            Dim interS As String
            Dim MyStation As Integer
            Try
                com2.Connection = Connection
                ' MyStation is 1 and goes to the MaxRunningPrograms column for B controllers.
                MyStation = 1    'Start with 1 instead of 0.
                ' Fifty-four slots in the same order as SaveACCController's array, since both feed
                ' the same column list.
                Dim sqlTempRow(53) As Object
                SaveBController = True
                sqlTempRow(0) = c.ControllerID
                sqlTempRow(1) = c.LocalID
                sqlTempRow(2) = c.Site.SiteID
                sqlTempRow(3) = "'" & ReplaceSingleQuote(c.ControllerName) & "'"
                sqlTempRow(4) = "'" & ReplaceSingleQuote(c.Description) & "'"
                sqlTempRow(5) = c.ControllerType
                sqlTempRow(6) = c.StationList.Count

                sqlTempRow(7) = c.MaxWaterFlow
                sqlTempRow(8) = c.WaterFlowUnits

                ' Three sensors are read, so Sensors must hold at least three entries.
                sqlTempRow(9) = c.Sensors(0).SensorResponse
                sqlTempRow(10) = c.Sensors(0).SensorType
                sqlTempRow(11) = c.Sensors(0).SensorTriggerDelay
                sqlTempRow(12) = c.Sensors(0).SensorShutdownTime

                sqlTempRow(13) = c.Sensors(1).SensorResponse
                sqlTempRow(14) = c.Sensors(1).SensorType
                sqlTempRow(15) = c.Sensors(1).SensorTriggerDelay
                sqlTempRow(16) = c.Sensors(1).SensorShutdownTime

                sqlTempRow(17) = c.Sensors(2).SensorResponse
                sqlTempRow(18) = c.Sensors(2).SensorType
                sqlTempRow(19) = c.Sensors(2).SensorTriggerDelay
                sqlTempRow(20) = c.Sensors(2).SensorShutdownTime


                sqlTempRow(21) = c.SeasonAdjust
                sqlTempRow(22) = c.ValveDelay

                sqlTempRow(23) = c.RepairFlag

                'Changed DamagedDate and DamagedTime to strings "DATE" and "TIME" representation from DateTime values
                '5/7/10 dbv3
                sqlTempRow(24) = NullIfEmpty(c.DamagedDate)
                ' An empty damaged date or time is stored as NULL rather than as an empty quoted
                ' literal.
                sqlTempRow(25) = NullIfEmpty(c.DamagedTime)

                sqlTempRow(26) = c.PowerState
                sqlTempRow(27) = c.RainOffDays

                'Changed OffDate to string "DATE" representation from a DateTime value
                sqlTempRow(28) = NullIfEmpty(c.OffDate)
                sqlTempRow(29) = NullIfEmpty(c.UpdateDate)
                sqlTempRow(30) = NullIfEmpty(c.UpdateTime)

                sqlTempRow(31) = False
                sqlTempRow(32) = True
                ' Unlike the ACC row, NewICCFlag comes from the controller itself.
                sqlTempRow(33) = c.NewICCFlag

                'ACC Only
                sqlTempRow(34) = c.ControllerMode
                sqlTempRow(35) = MyStation

                ' Setting to 0 because 'Checkit sets to 0
                sqlTempRow(36) = 0
                sqlTempRow(37) = 0
                sqlTempRow(38) = 0
                sqlTempRow(39) = 0

                sqlTempRow(40) = c.SmartstackSSGMode

                ' Also Setting to 0 because 'Checkit sets to 0
                sqlTempRow(41) = 0
                sqlTempRow(42) = 0
                ' B controllers write fixed values in the ACC columns: -1 for ControllerAddress
                ' and IsMasterACC, 0 for the PMV location types, NULL for the contact and
                ' retrieval columns, and False for daylight saving.
                sqlTempRow(43) = -1
                sqlTempRow(44) = -1
                sqlTempRow(45) = 0
                sqlTempRow(46) = 0
                sqlTempRow(47) = "NULL"
                sqlTempRow(48) = "NULL"
                sqlTempRow(49) = "NULL"
                sqlTempRow(50) = "NULL"
                sqlTempRow(51) = "NULL"
                sqlTempRow(52) = False
                sqlTempRow(53) = c.CommEnabled

                interS = Join(sqlTempRow, ", ")
                Dim query As String = "INSERT INTO [CONTROLLERS] ([ControllerID], [LocalID], [LocationID], [ControllerName], " _
                & "[Description], [Type], [NumberOfStations], [WaterFlow], [WaterFlowUnits], " _
                & "[Sensor1Response], [Sensor1Type], [Sensor1TriggerDelay], [Sensor1ShutdownTime], " _
                & "[Sensor2Response], [Sensor2Type], [Sensor2TriggerDelay], [Sensor2ShutdownTime], " _
                & "[Sensor3Response], [Sensor3Type], [Sensor3TriggerDelay], [Sensor3ShutdownTime], " _
                & "[SeasonAdjust], [ValveDelay], [RepairFlag], [DamagedDate], [DamagedTime], [PowerState], [RainOffDays], " _
                & "[OffDate], [UpdateDate], [UpdateTime], [KillFlag], [ModifiedFlag], [NewICCFlag], [ACCMode], " _
                & "[MaxRunningPrograms], [Sensor4Response], [Sensor4Type], [Sensor4TriggerDelay],[Sensor4ShutdownTime], " _
                & "[SmartStackSSGMode], [PMV1SettingType], [PMV2SettingType],[ControllerAddress],[IsMasterACC],[PMV1LocationType]," _
                & "[PMV2LocationType],[ContactInfo1],[ContactInfo2],[ContactInfo3],[ContactInfo4],[RetrievedTime],[UseDaylightSavingsTime],[CommEnabled]) " _
                & " VALUES (" & interS & ")"

                com2.CommandText = query
                dbHelper.DBExecuteSQL(Connection, com2, False)
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Save all the windows stored in the controller
        Private Function SaveControllerNonWaterWindows(ByVal c2 As CoreFramework.ControllerBase) As Boolean
            Dim interS As String
            Dim comment As String
            Dim com As System.Data.OleDb.OleDbCommand
            Dim w As IMSCore.CoreFramework.NonWaterWindow

            Try
                ' Seven slots matching the NonWaterWindows columns. DeviceType is taken from each
                ' window itself.
                Dim sqlTempRow(6) As Object
                For Each w In c2.ControllerNonWaterWindows
                    sqlTempRow(0) = w.NonWaterWindowID
                    sqlTempRow(1) = w.DeviceId
                    sqlTempRow(2) = w.DeviceType
                    ' Start and end times are saved as quoted text.
                    sqlTempRow(3) = "'" & ReplaceSingleQuote(w.StartTime) & "'"
                    sqlTempRow(4) = "'" & ReplaceSingleQuote(w.EndTime) & "'"
                    sqlTempRow(5) = w.RepeatType
                    sqlTempRow(6) = "'" & ReplaceSingleQuote(w.Note) & "'"

                    interS = Join(sqlTempRow, ", ")
                    comment = "INSERT INTO [NonWaterWindows] " _
                        & " ([NonWWID], [DeviceID], [DeviceType], [StartTime], [EndTime], [Repeat], [Note]) " _
                        & " VALUES (" & interS & ")"

                    com = New System.Data.OleDb.OleDbCommand()

                    AttachTransaction(com)

                    com.Connection = Connection
                    com.CommandText = comment
                    dbHelper.DBExecuteSQL(dbConnection, com, False)
                Next

                If TypeOf c2 Is CoreFramework.ACCController Then
                    ' ACC program windows go into their own table. That save logs its own errors,
                    ' so this function still returns True when it fails.
                    SaveACCNonWaterWindows(CType(c2, CoreFramework.ACCController))
                End If
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Save the non water windows of the ACC programs
        Private Sub SaveACCNonWaterWindows(ByVal c As CoreFramework.ACCController)
            Try
                Dim myProgram As CoreFramework.ACCProgram
                Dim interS As String
                Dim SingleACCNonWaterWindow As CoreFramework.NonWaterWindowACC
                Dim sqlTempRow(8) As Object
                Dim query As String
                Dim com As System.Data.OleDb.OleDbCommand

                For Each myProgram In c.ProgramsList
                    ' Each program carries at most one ACC window; programs without one are
                    ' skipped.
                    If myProgram.NonWaterWindowACC IsNot Nothing Then
                        SingleACCNonWaterWindow = myProgram.NonWaterWindowACC
                        sqlTempRow(0) = SingleACCNonWaterWindow.NonWaterWindowID
                        ' ProgramID comes from the window's Program reference, and ControllerID
                        ' from the program's controller.
                        sqlTempRow(1) = SingleACCNonWaterWindow.Program.ProgramID
                        sqlTempRow(2) = "'" & ReplaceSingleQuote(SingleACCNonWaterWindow.Note) & "'"
                        sqlTempRow(3) = "'" & ReplaceSingleQuote(SingleACCNonWaterWindow.StartTime) & "'"
                        sqlTempRow(4) = "'" & ReplaceSingleQuote(SingleACCNonWaterWindow.EndTime) & "'"
                        sqlTempRow(5) = "'" & ReplaceSingleQuote(SingleACCNonWaterWindow.DailySchedule) & "'"
                        sqlTempRow(6) = "'" & ReplaceSingleQuote(SingleACCNonWaterWindow.ReferenceDate) & "'"
                        sqlTempRow(7) = myProgram.Controller.ControllerID
                        sqlTempRow(8) = SingleACCNonWaterWindow.InUse

                        interS = Join(sqlTempRow, ", ")
                        query = "INSERT INTO [ACCNonWaterWindows]" &
                                " ([ID], [ProgramID], [Notes], [StartTime], " &
                                "[EndTime], [DailySchedule], [ReferenceDate], " &
                                "[ControllerID], [InUse]) " &
                                " VALUES (" & interS & ")"

                        com = New System.Data.OleDb.OleDbCommand()

                        AttachTransaction(com)

                        com.Connection = Connection
                        com.CommandText = query
                        dbHelper.DBExecuteSQL(Connection, com, False)
                    End If
                Next
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try

        End Sub

        ' Saves all of the stations
        Private Function SaveStations(ByVal c As CoreFramework.ControllerBase) As Boolean
            Try
                Dim myStation As CoreFramework.Station
                Dim interS As String
                ' Sixteen slots matching the sixteen Stations columns.
                Dim sqlTempRow(15) As Object
                Dim query As String
                Dim com As System.Data.OleDb.OleDbCommand

                For Each myStation In c.StationList
                    sqlTempRow(0) = myStation.StationID
                    sqlTempRow(1) = myStation.LocalID
                    sqlTempRow(2) = myStation.Controller.ControllerID
                    sqlTempRow(3) = "'" & ReplaceSingleQuote(myStation.Name) & "'"
                    sqlTempRow(4) = myStation.WaterFlow
                    '*************************************************************************
                    'waterflowunits setting is treated as an IMS constant, stored
                    'at the system level in the systems table.

                    'change WF setting format based on units selected- always valid.
                    Select Case c.Site.System.WaterFlowUnit
                        ' The station's setting is forced to fit the system unit, and the station
                        ' object itself is changed, not just the saved row. Cubic meters always
                        ' give 3 and Liters always 2. Gallons keeps 0 or 1 but turns any other
                        ' value, such as 2, into 0. Other units leave the setting as it is.
                        Case ControllerEmulation.FlowUnit_e.CubicMeters
                            'when a cu/city unit is selected, set WF setting to "cu/." 
                            myStation.WaterFlowSetting = 3    'cu/.
                        Case ControllerEmulation.FlowUnit_e.Gallons
                            'when gm/gpm is selected, set WF setting to valid enum value
                            If Not (myStation.WaterFlowSetting = 1 Or myStation.WaterFlowSetting = 0) Then
                                myStation.WaterFlowSetting = 0    'gpm.
                            End If
                        Case ControllerEmulation.FlowUnit_e.Liters
                            'when lm/lpm is selected, set WF setting to enum value
                            myStation.WaterFlowSetting = 2    'lpm.
                    End Select
                    '*************************************************************************
                    sqlTempRow(5) = myStation.WaterFlowSetting
                    sqlTempRow(6) = myStation.MasterValve

                    sqlTempRow(7) = myStation.CycleTime
                    sqlTempRow(8) = myStation.SoakTime
                    sqlTempRow(9) = myStation.ActiveFlag
                    sqlTempRow(10) = myStation.ModifiedFlag

                    'ACC Only
                    If TypeOf c Is CoreFramework.ACCController Then
                        ' For ACC controllers each station must be a StationACC; otherwise the
                        ' cast throws and the function returns False.
                        sqlTempRow(11) = CType(myStation, CoreFramework.StationACC).FlowAlarmDelay
                        sqlTempRow(12) = CType(myStation, CoreFramework.StationACC).FlowLimitPercentage
                        sqlTempRow(13) = CType(myStation, CoreFramework.StationACC).MasterValve2
                        sqlTempRow(14) = CType(myStation, CoreFramework.StationACC).DecoderPowerFactor
                        sqlTempRow(15) = CType(myStation, CoreFramework.StationACC).FlowDesignation
                    Else
                        ' Other controllers write -1, -1, False, -1 and 0 into the ACC-only
                        ' columns.
                        sqlTempRow(11) = -1
                        sqlTempRow(12) = -1
                        sqlTempRow(13) = False
                        sqlTempRow(14) = -1
                        sqlTempRow(15) = 0
                    End If

                    interS = Join(sqlTempRow, ", ")
                    query = "INSERT INTO [Stations] " _
                    & " ([StationID], [LocalID], [ControllerID], [StationName], " _
                    & "[WaterFlow], [WaterFlowUnits], [MasterValve], [CycleTime], [SoakTime], " _
                    & "[ActiveFlag], [ModifiedFlag], [Delay], [Limit], [MV2], [DecPF],[FlowDesignation]) " _
                    & " VALUES (" & interS & ")"

                    com = New OleDb.OleDbCommand
                    AttachTransaction(com)
                    com.Connection = Connection
                    com.CommandText = query
                    dbHelper.DBExecuteSQL(Connection, com, False)
                Next
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Save all the alarms info for the controller
        Private Function SaveAlarms(ByVal c2 As CoreFramework.ControllerBase) As Boolean
            Try
                Dim oldAlarmEvent As IMSCore.CoreFramework.Alarm
                Dim oldAlarmEventA As CoreFramework.AlarmACC
                Dim interS As String
                Dim sqlTempRow(13) As Object
                Dim query As String
                Dim com As OleDbCommand
                Dim comA As OleDbCommand

                ' B controllers write each of their alarms with its own fields. Other controllers
                ' write only alarms that are AlarmACC and skip the rest.
                SaveAlarms = True
                If TypeOf c2 Is CoreFramework.BController Then

                    For Each oldAlarmEvent In c2.AlarmList
                        sqlTempRow(0) = oldAlarmEvent.AlarmID
                        sqlTempRow(1) = oldAlarmEvent.LocalID
                        sqlTempRow(2) = oldAlarmEvent.ControllerID
                        sqlTempRow(3) = oldAlarmEvent.AlarmType
                        sqlTempRow(4) = "'" & ReplaceSingleQuote(oldAlarmEvent.AlarmDate) & "'"
                        sqlTempRow(5) = "'" & ReplaceSingleQuote(oldAlarmEvent.StartTime) & "'"
                        sqlTempRow(6) = oldAlarmEvent.Duration
                        sqlTempRow(7) = oldAlarmEvent.CompleteFlag
                        sqlTempRow(8) = oldAlarmEvent.NotReadFlag
                        sqlTempRow(9) = oldAlarmEvent.SiteID
                        ' The four ACC columns get -1; the last is the string -1, which gives the
                        ' same text after Join.
                        sqlTempRow(10) = -1
                        sqlTempRow(11) = -1
                        sqlTempRow(12) = -1
                        sqlTempRow(13) = "-1"

                        interS = Join(sqlTempRow, ", ")
                        query = "INSERT INTO [ALARMS] " _
                                 & " ([AlarmID], [LocalID], [ControllerID], [Type], [Date], " _
                                 & "[StartTime], [Duration], [CompleteFlag], [NotReadFlag], [LocationID],[ACCProgramID],[ACCDescriptionCode],[ACCReasonCode],[ACCModeCode]) " _
                                 & " VALUES (" & interS & ")"

                        com = New OleDbCommand
                        AttachTransaction(com)
                        com.Connection = Connection
                        com.CommandText = query
                        dbHelper.DBExecuteSQL(Connection, com, False)
                    Next

                Else

                    For Each oldAlarmEvent In c2.AlarmList
                        If TypeOf (oldAlarmEvent) Is CoreFramework.AlarmACC Then
                            oldAlarmEventA = CType(oldAlarmEvent, CoreFramework.AlarmACC)
                            sqlTempRow(0) = oldAlarmEventA.AlarmID
                            sqlTempRow(1) = oldAlarmEventA.LocalID
                            sqlTempRow(2) = oldAlarmEventA.ControllerID
                            ' ACC alarms store Type 0 and Duration 0, and put EventDate_ACC into
                            ' both Date and StartTime.
                            sqlTempRow(3) = 0
                            sqlTempRow(4) = "'" & ReplaceSingleQuote(oldAlarmEventA.EventDate_ACC) & "'"
                            sqlTempRow(5) = "'" & ReplaceSingleQuote(oldAlarmEventA.EventDate_ACC) & "'"
                            sqlTempRow(6) = 0
                            sqlTempRow(7) = oldAlarmEventA.CompleteFlag
                            sqlTempRow(8) = oldAlarmEventA.NotReadFlag
                            sqlTempRow(9) = oldAlarmEventA.SiteID
                            Try
                                ' The program is looked up by the alarm's ProgramIndex in the
                                ' controller's list. An index outside the list, or any other
                                ' error, stores -1 instead of failing the whole save.
                                sqlTempRow(10) = c2.ProgramsList(CType(oldAlarmEventA, CoreFramework.AlarmACC).ProgramIndex).ProgramID
                            Catch ex As Exception
                                sqlTempRow(10) = -1
                            End Try

                            sqlTempRow(11) = oldAlarmEventA.Description_ACC ' acc desc id.
                            sqlTempRow(12) = oldAlarmEventA.Reason_ACC
                            sqlTempRow(13) = oldAlarmEventA.Mode_ACC

                            interS = Join(sqlTempRow, ", ")
                            query = "INSERT INTO [ALARMS] " _
                                     & " ([AlarmID], [LocalID], [ControllerID], [Type], [Date], " _
                                     & "[StartTime], [Duration], [CompleteFlag], [NotReadFlag], [LocationID],[ACCProgramID],[ACCDescriptionCode],[ACCReasonCode],[ACCModeCode]) " _
                                     & " VALUES (" & interS & ")"

                            comA = New OleDbCommand
                            AttachTransaction(comA)
                            comA.Connection = Connection
                            comA.CommandText = query
                            dbHelper.DBExecuteSQL(Connection, comA, False)
                        End If
                    Next
                End If

                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Fills the row of values for a program
        Private Sub FillProgramRow(ByRef sqlTempRow() As Object, ByVal p As CoreFramework.ProgramBase)
            Try
                ' Fills the twenty-six slots that SaveProgram joins, in Programs column order.
                ' Slot 1 holds ProgramIndex for the LocalID column, and slot 4, EveryOtherDay, is
                ' always False.
                sqlTempRow(0) = p.ProgramID
                sqlTempRow(1) = p.ProgramIndex
                sqlTempRow(2) = p.Controller.ControllerID
                sqlTempRow(4) = False

                'set all dates based on enum value of ProgramMode .
                Select Case p.ProgramSchedule.SchedMode
                    Case IMMSEnums.ScheduleMode.weekday_sm
                        sqlTempRow(3) = True
                        sqlTempRow(5) = False
                        sqlTempRow(13) = False
                        sqlTempRow(14) = False
                    Case IMMSEnums.ScheduleMode.interval_sm
                        sqlTempRow(3) = False
                        sqlTempRow(5) = True
                        sqlTempRow(13) = False
                        sqlTempRow(14) = False
                    Case IMMSEnums.ScheduleMode.even_sm
                        sqlTempRow(3) = False
                        sqlTempRow(5) = False
                        sqlTempRow(13) = False
                        sqlTempRow(14) = True
                    Case IMMSEnums.ScheduleMode.odd_sm
                        sqlTempRow(3) = False
                        sqlTempRow(5) = False
                        sqlTempRow(13) = True
                        sqlTempRow(14) = False
                End Select

                ' dayOfWeek(0) goes to the Sunday column through dayOfWeek(6) to Saturday.
                sqlTempRow(6) = p.ProgramSchedule.dayOfWeek(0)
                sqlTempRow(7) = p.ProgramSchedule.dayOfWeek(1)
                sqlTempRow(8) = p.ProgramSchedule.dayOfWeek(2)
                sqlTempRow(9) = p.ProgramSchedule.dayOfWeek(3)
                sqlTempRow(10) = p.ProgramSchedule.dayOfWeek(4)
                sqlTempRow(11) = p.ProgramSchedule.dayOfWeek(5)
                sqlTempRow(12) = p.ProgramSchedule.dayOfWeek(6)

                sqlTempRow(15) = p.ProgramSchedule.IntervalLength
                sqlTempRow(16) = "'" & ReplaceSingleQuote(p.FirstDate) & "'"
                sqlTempRow(17) = 0

                Dim sat As Integer

                ' B programs get fixed values in the ACC-only columns: season adjust 100,
                ' StartMode 0, controller-level season adjust mode, empty quoted name and
                ' patterns, and 0 for station delay and exclusion.
                If TypeOf p Is IMSCore.CoreFramework.BProgram Then
                    sat = 100 ' only for B's
                    sqlTempRow(18) = sat
                    sqlTempRow(19) = 0 ' doesnt exist

                    sqlTempRow(20) = IMMSEnums.ACCSeasonAdjustMode.ControllerLevelSeasonAdjust_e
                    sqlTempRow(21) = "''"
                    sqlTempRow(22) = 0
                    sqlTempRow(23) = "''"
                    sqlTempRow(24) = "''"
                    sqlTempRow(25) = 0

                Else
                    ' ACC programs take all of these from the program and its schedule, quoting
                    ' the text fields.
                    sat = CType(p, IMSCore.CoreFramework.ACCProgram).SeasonAdjust
                    sqlTempRow(18) = sat
                    sqlTempRow(19) = CType(p, IMSCore.CoreFramework.ACCProgram).ProgramStackOverlapSetting

                    sqlTempRow(20) = CType(p, IMSCore.CoreFramework.ACCProgram).SeasonAdjustMode
                    sqlTempRow(21) = "'" & ReplaceSingleQuote(CType(p, IMSCore.CoreFramework.ACCProgram).ProgramName) & "'"
                    If sqlTempRow(21) Is Nothing Then sqlTempRow(21) = "''"
                    sqlTempRow(22) = CType(p, IMSCore.CoreFramework.ACCProgram).StationDelay
                    sqlTempRow(23) = "'" & ReplaceSingleQuote(p.ProgramSchedule.IntervalOnOffPattern) & "'"
                    sqlTempRow(24) = "'" & ReplaceSingleQuote(p.ProgramSchedule.OddEvenOnOffPattern) & "'"
                    sqlTempRow(25) = p.ProgramSchedule.IntervalOddEvenExclusion
                End If

            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Sub

        ' Store a program for the controller
        Private Sub SaveProgram(ByVal p As IMSCore.CoreFramework.ProgramBase)
            Try
                Dim sqlTempRow(25) As Object
                Dim interS As String
                Dim com As System.Data.OleDb.OleDbCommand
                Dim query As String

                ' The array has twenty-six slots, the number of columns FillProgramRow fills and
                ' the insert lists.
                FillProgramRow(sqlTempRow, p)

                interS = Join(sqlTempRow, ", ")
                com = New OleDbCommand()
                AttachTransaction(com)
                query = "INSERT INTO [Programs] ( [ProgramId], [LocalID], [ControllerID], [WeekDay], " &
                "[EveryOtherDay], [Interval], [Sunday], [Monday], [Tuesday], " &
                "[Wednesday], [Thursday], [Friday],  [Saturday], [Odd], " &
                "[Even], [IntervalDays],  [FirstDate], [ModifiedFlag], [SeasonAdjust], " &
                " [StartMode], [SeasonAdjustMode], [Name], [StationDelay],[IntervalOnOffPattern],[OddEvenOnOffPattern],[IntervalOddEvenExclusion] ) " &
                "VALUES (" & interS & ")"

                com.Connection = Connection
                com.CommandText = query
                dbHelper.DBExecuteSQL(Connection, com, False)

            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Throw ex
            End Try
        End Sub

        ' Save all the programs of the controller, with their runtimes and start times
        Private Function SavePrograms(ByVal c2 As CoreFramework.ControllerBase) As Boolean
            ' Writes each program, then its runtimes, then its start times. SaveStartTimes logs
            ' its own errors and carries on, while SaveProgram and SaveRuntimes rethrow. So a
            ' program or runtime failure makes this return False and roll back the save.
            Try
                Dim myProgram As IMSCore.CoreFramework.ProgramBase
                SavePrograms = True
                For Each myProgram In c2.ProgramsList
                    SaveProgram(myProgram)
                    SaveRuntimes(myProgram)
                    SaveStartTimes(myProgram)
                Next
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Save the start time for the program
        Private Sub SaveStartTime(ByVal s As ControllerEmulation.StartTime)
            Dim sqlTempString As String
            Dim com As OleDbCommand
            Dim comment As String

            Try
                Dim sqlTempRow(4) As Object
                sqlTempRow(0) = s.ID
                sqlTempRow(1) = s.LocalID
                sqlTempRow(2) = s.ParentProgram.ProgramID
                ' The start time is stored as quoted text with ModifiedFlag True; ProgramID comes
                ' from the start time's parent program.
                sqlTempRow(3) = "'" & ReplaceSingleQuote(s.StartTime) & "'"
                sqlTempRow(4) = True

                sqlTempString = Join(sqlTempRow, ", ")
                comment = "INSERT INTO [StartTimes] " _
                    & " ([StartTimeId], [LocalID], [ProgramID], [StartTime], [ModifiedFlag]) " _
                    & " VALUES (" & sqlTempString & ")"

                com = New OleDbCommand()
                AttachTransaction(com)
                com.Connection = Connection
                com.CommandText = comment
                dbHelper.DBExecuteSQL(Connection, com, False)

            Catch ex As Exception
                ' Errors are logged and not rethrown, so one bad start time does not stop the
                ' others or fail the save.
                errHandler.HandleException(ex, True)
            End Try
        End Sub

        ' Save all the start times for the program
        Private Sub SaveStartTimes(ByVal p As IMSCore.CoreFramework.ProgramBase)
            Try
                Dim st As ControllerEmulation.StartTime
                For Each st In p.ProgramStartTimes
                    SaveStartTime(st)
                Next
            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Sub

        ' Save the runtimes for the stations
        Private Function SaveRuntime(ByVal r As IMSCore.CoreFramework.RuntimeBase, ByVal stationDevNum As Integer, ByVal ssgDevNum As Integer) As Boolean
            Try
                Dim dataRow(6) As Object
                Dim query As String
                Dim interS As String
                Dim x10 As Boolean

                ' Station runtimes go to Runtimes with SSGID -1, and SSG runtimes go to
                ' RuntimesSSGs with the SSG's own ID. LocalID is the position number passed in by
                ' SaveRuntimes.
                If TypeOf r.StationDevice Is IMSCore.CoreFramework.Station OrElse TypeOf r.StationDevice Is IMSCore.CoreFramework.StationACC Then
                    dataRow(0) = r.ID
                    dataRow(1) = stationDevNum
                    dataRow(2) = r.Program.ProgramID
                    dataRow(4) = True
                    dataRow(5) = -1 'no SSG
                    ' B program durations are stored times 10 with X10 True; other programs store
                    ' the value unchanged with X10 False. Example: a B runtime of 12 is saved as
                    ' 120 with X10 True, and an ACC runtime of 12 as 12 with X10 False.
                    If TypeOf r.Program Is CoreFramework.BProgram Then
                        'change added to store runtimes as tenth of vminutes in db.
                        'do the store as 10ths first.
                        dataRow(3) = r.Duration * 10
                        x10 = True
                    Else
                        dataRow(3) = r.Duration
                        x10 = False
                    End If
                    dataRow(6) = x10

                    interS = Join(dataRow, ", ")
                    query = "INSERT INTO [Runtimes] ([RunTimeID], [LocalID], [ProgramID], [Runtime], [ModifiedFlag], [SSGID],[X10])  VALUES (" & interS & ")"
                ElseIf TypeOf r.StationDevice Is IMSCore.CoreFramework.SSG Then
                    Dim rowData(5) As Object
                    rowData(0) = r.ID
                    rowData(1) = ssgDevNum
                    rowData(2) = r.Program.ProgramID
                    rowData(3) = r.Duration
                    rowData(4) = True
                    rowData(5) = CType(r.StationDevice, IMSCore.CoreFramework.SSG).SSGID

                    interS = Join(rowData, ", ")

                    query = "INSERT INTO [RuntimesSSGs] ([RunTimeID], [LocalID], [ProgramID], [Runtime], [ModifiedFlag], [SSGID])  VALUES (" & interS & ")"

                End If
                Dim com As OleDbCommand
                com = New OleDbCommand()
                AttachTransaction(com)
                com.Connection = Connection
                com.CommandText = query
                dbHelper.DBExecuteSQL(Connection, com, False)

            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Throw ex
            End Try

        End Function

        ' Storing the runtimes for the program
        Private Function SaveRuntimes(ByVal p As IMSCore.CoreFramework.ProgramBase) As Boolean
            Try
                Dim s, s2 As Integer
                Dim r As CoreFramework.RuntimeBase
                Dim rssg As CoreFramework.RuntimeBase

                ' Two counters, each starting at 1: s numbers station runtimes and s2 numbers SSG
                ' runtimes.
                s = 1
                s2 = 1

                For Each r In p.Runtimes
                    If TypeOf r.StationDevice Is IMSCore.CoreFramework.Station Or TypeOf r.StationDevice Is IMSCore.CoreFramework.StationACC Then

                        'have to make sure not to add any sta runs for stations that don't exist in the controller
                        '2 AUG 06
                        If s <= p.Controller.StationList.Count Then
                            ' A station runtime is saved only while its position is within the
                            ' controller's station count, but s still advances, so surplus entries
                            ' are skipped. Example: 3 stations and 5 station runtimes save
                            ' positions 1 to 3 and drop 4 and 5.
                            SaveRuntime(r, s, s2)
                        End If
                        s = s + 1
                    ElseIf TypeOf r.StationDevice Is IMSCore.CoreFramework.SSG Then

                        'This is different than normal stations how they are programmed
                        'we need to really let this go as stationID = -1 as a check on these type of devices check in the QW, and probably a few other places
                        '23 MAY07
                        'DBP controller looks at programstarttimes to determine if a day is programmed
                        SaveRuntime(r, s, s2)
                        ' Each SSG runtime takes the next s2 position.
                        s2 = s2 + 1
                    End If
                Next

                ' ACC programs also hold RuntimesSSGs, and their numbering continues from s2. For
                ' example, 2 SSG runtimes in Runtimes followed by 3 here get LocalIDs 1 and 2,
                ' then 3, 4 and 5.
                If TypeOf p Is IMSCore.CoreFramework.ACCProgram Then
                    For Each rssg In CType(p, CoreFramework.ACCProgram).RuntimesSSGs
                        If TypeOf rssg.StationDevice Is IMSCore.CoreFramework.SSG Then
                            SaveRuntime(rssg, s, s2)
                            s2 = s2 + 1
                        End If
                    Next
                End If

            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Throw ex
            End Try

        End Function

        ' Save all sites
        Public Function SaveAllSites() As Boolean
            Try
                Dim s As String
                Dim Row(15) As Object
                Dim site As IMSCore.CoreFramework.SiteBase

                Dim com As System.Data.OleDb.OleDbCommand
                Dim sql As String
                Dim con As OleDb.OleDbConnection

                con = Connection

                com = New OleDbCommand()
                AttachTransaction(com)

                'Clean the database of old sites
                sql = "delete from locations"
                ' Removes every site row before reinsertion, all inside the SaveDB transaction.
                com.Connection = Connection
                com.CommandText = sql
                dbHelper.DBExecuteSQL(con, com, False)

                ' Site-level windows, device types 1 and 11, are cleared here and rewritten per
                ' site by SaveSiteWaterWindow.
                sql = "delete from nonwaterwindows where (devicetype = 1 or devicetype = 11)"
                com.Connection = dbConnection
                com.CommandText = sql
                dbHelper.DBExecuteSQL(dbConnection, com, False)

                'inster the new sites into the database
                For Each site In SystemObject.SystemSites

                    ' Sixteen slots in Locations column order; SiteType is 1 for SiteACC sites and
                    ' 0 for others.
                    Row(0) = site.SiteID
                    Row(1) = site.LocalID
                    Row(2) = site.SystemID
                    Row(3) = "'" & ReplaceSingleQuote(site.SiteName) & "'"
                    Row(4) = site.RFID
                    Row(5) = "'" & ReplaceSingleQuote(site.Description) & "'"
                    Row(6) = site.MaxWaterFlow
                    Row(7) = site.WaterFlowUnits
                    Row(8) = site.CommType
                    Row(9) = "'" & ReplaceSingleQuote(site.PhoneNumber) & "'"
                    Row(10) = site.RepairFlag
                    Row(11) = "'" & ReplaceSingleQuote(site.DamagedDate) & "'"
                    Row(12) = "'" & ReplaceSingleQuote(site.DamagedTime) & "'"
                    Row(13) = site.StartFlag
                    If TypeOf site Is IMSCore.CoreFramework.SiteACC Then
                        Row(14) = 1
                    Else
                        Row(14) = 0
                    End If
                    Row(15) = site.CommEnabled

                    s = Join(Row, ", ")
                    sql = "INSERT INTO [Locations] ([LocationID], [LocalID], [SystemID], [LocationName], " _
                           & "[RFID], [Description],[WaterFlow], [WaterFlowUnits], [CommType], [PhoneNumber]," _
                           & "[RepairFlag], [DamagedDate], [DamagedTime], [StartFlag], [SiteType], [CommEnabled]) " _
                           & " VALUES (" & s & ")"

                    com.Connection = Connection
                    com.CommandText = sql
                    dbHelper.DBExecuteSQL(dbConnection, com, False)

                    ' Writes this site's windows right after its row. Errors there are logged and
                    ' do not make this step fail.
                    SaveSiteWaterWindow(site)
                Next
                Return True

            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Save the 'Smart' water  window
        Public Sub SaveSiteWaterWindow(siteE As CoreFramework.SiteBase)
            Try
                ' Save all of the nonWaterWindows
                Dim Row(6) As Object
                Dim s As String
                Dim query As String
                Dim w As IMSCore.CoreFramework.NonWaterWindow

                Dim com As System.Data.OleDb.OleDbCommand

                ' One NonWaterWindows row per site window, using the device type each window
                ' carries. The transaction is attached when SaveDB has one open.
                For Each w In siteE.SiteNonWaterWindows

                    Row(0) = w.NonWaterWindowID
                    Row(1) = w.DeviceId
                    Row(2) = w.DeviceType
                    Row(3) = "'" & ReplaceSingleQuote(w.StartTime) & "'"
                    Row(4) = "'" & ReplaceSingleQuote(w.EndTime) & "'"
                    Row(5) = w.RepeatType
                    Row(6) = "'" & ReplaceSingleQuote(w.Note) & "'"

                    s = Join(Row, ", ")
                    query = "INSERT INTO [NonWaterWindows] " _
                        & " ([NonWWID], [DeviceID], [DeviceType], [StartTime], [EndTime], [Repeat], [Note]) " _
                        & " VALUES (" & s & ")"

                    com = New System.Data.OleDb.OleDbCommand()
                    AttachTransaction(com)
                    com.Connection = Connection
                    com.CommandText = query
                    dbHelper.DBExecuteSQL(dbConnection, com, False)
                Next

            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Sub

        Public Sub SaveSystemWaterWindow()
            Try
                ' Save all of the SYSTEM nonWaterWindows
                Dim Row(6) As Object
                Dim s As String
                Dim query As String
                Dim w As IMSCore.CoreFramework.NonWaterWindow

                Dim com As System.Data.OleDb.OleDbCommand

                ' Same row layout as the site and controller windows, taken from the system's own
                ' list. SaveSystemInfo calls this after deleting the device type 0 rows.
                For Each w In imsSystem.NonWaterWindows

                    Row(0) = w.NonWaterWindowID
                    Row(1) = w.DeviceId
                    Row(2) = w.DeviceType
                    Row(3) = "'" & ReplaceSingleQuote(w.StartTime) & "'"
                    Row(4) = "'" & ReplaceSingleQuote(w.EndTime) & "'"
                    Row(5) = w.RepeatType
                    Row(6) = "'" & ReplaceSingleQuote(w.Note) & "'"

                    s = Join(Row, ", ")
                    query = "INSERT INTO [NonWaterWindows] " _
                        & " ([NonWWID], [DeviceID], [DeviceType], [StartTime], [EndTime], [Repeat], [Note]) " _
                        & " VALUES (" & s & ")"

                    com = New System.Data.OleDb.OleDbCommand()
                    AttachTransaction(com)
                    com.Connection = Connection
                    com.CommandText = query
                    ' Runs the command directly on the class connection, which must be open. With
                    ' SaveDB's transaction attached, the insert is part of that save.
                    com.ExecuteNonQuery()
                Next

            Catch ex As Exception
                errHandler.HandleException(ex, True)
            End Try
        End Sub

        ' Save OFF-DATES
        Public Function SaveOffDates() As Boolean
            Try
                Dim date2 As IMSCore.CoreFramework.OffDate
                Dim s As String
                Dim query As String
                Dim Con As OleDb.OleDbConnection

                Dim com As System.Data.OleDb.OleDbCommand
                Dim sql As String

                Con = dbConnection

                com = New OleDbCommand()
                AttachTransaction(com)

                'Clear the databse
                sql = "delete from offdates"
                ' Off dates are deleted and rewritten from the model's list inside the SaveDB
                ' transaction.
                com.Connection = dbConnection
                com.CommandText = sql
                dbHelper.DBExecuteSQL(Con, com, False)

                Dim Row(5) As Object
                For Each date2 In SystemObject.OffDatesList

                    Row(0) = date2.OffDateID
                    Row(1) = date2.DeviceID
                    Row(2) = date2.DeviceType
                    ' Date and note are quoted text; ID, device ID, device type and recurrence are
                    ' written as plain values.
                    Row(3) = "'" & ReplaceSingleQuote(date2.OffDateDate) & "'"
                    Row(4) = "'" & ReplaceSingleQuote(date2.Note) & "'"
                    Row(5) = date2.Recurrence

                    s = Join(Row, ", ")
                    query = "INSERT INTO [OffDates] ([OffDateID], [DeviceID], [DeviceType]," _
                               & "[Date], [Note], [Recurrrence]) VALUES (" & s & ")"

                    com.Connection = Connection
                    com.CommandText = query
                    dbHelper.DBExecuteSQL(dbConnection, com, False)
                Next
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

        ' Saves all of the notes for this site
        Public Function SaveNotes() As Boolean
            Try
                Dim newNote As CoreFramework.Note
                Dim s As String
                Dim query As String

                Dim com As System.Data.OleDb.OleDbCommand
                Dim sql As String
                Dim Con As OleDb.OleDbConnection

                Con = dbConnection

                com = New OleDbCommand()
                AttachTransaction(com)

                'clean the db
                sql = "delete from notes"
                ' Notes are the last step of SaveDB, and a False here still rolls back everything
                ' written before it.
                com.Connection = dbConnection
                com.CommandText = sql
                dbHelper.DBExecuteSQL(Con, com, False)

                Dim Row(3) As Object
                ' Storing all of the data to the notes table 
                For Each newNote In SystemObject.NotesList

                    Row(0) = newNote.NoteID
                    ' Date and message are quoted and ID and recurrence are plain, matching the
                    ' four Notes columns.
                    Row(1) = "'" & ReplaceSingleQuote(newNote.NoteDate) & "'"
                    Row(2) = "'" & ReplaceSingleQuote(newNote.NoteMessage) & "'"
                    Row(3) = newNote.Recurrence

                    s = Join(Row, ", ")
                    query = "INSERT INTO [Notes]  ([NoteID], [Date], [Message], [Recurrence])  VALUES (" & s & ")"

                    com.Connection = Connection
                    com.CommandText = query
                    dbHelper.DBExecuteSQL(dbConnection, com, False)
                Next
                Return True
            Catch ex As Exception
                errHandler.HandleException(ex, True)
                Return False
            End Try
        End Function

#End Region

    End Class

End Namespace
