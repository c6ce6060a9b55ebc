' Brings an OleDb or SQL Server database schema up to CURRENT_VERSION one step at a time, and
' reads and writes the version string kept in the DBVERSION row of SystemValues. A caller reads
' the stored version with GetCurrentVersionInDB and passes it to UpdateLoop, which calls DoUpdate
' repeatedly. DoUpdate maps each version string to one UpdateNNN step and replaces the string with
' whatever that step returns. Each step adds missing tables or columns through DoesTableExist and
' ColumnExists, then records its target version with WriteVersionToDB and returns it, so a stopped
' run resumes at the last recorded step. All work shares the one connection in m_dbConnection,
' which helpers open and close as they go, and the ByRefTo helpers pick OleDb or SqlClient objects
' to match that connection's type. PopulateNextIDs separately computes the next free ID for each
' table from its largest stored key.
Imports System.Windows.Forms
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSDataAccess
Imports L337Toolkit
Imports System.Data.OleDb

Namespace IMMSDataAccess

    ''' <summary>
    ''' Handles Database Updates for old Versions.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DBMagic

        ''' <summary>
        ''' Target of UpdateLoop, compared as text with the stored version, so it has to match the
        ''' exact string the last step writes. Update0155 writes this constant itself, so a database
        ''' at "1.54" goes straight to whatever value it holds.
        ''' </summary>
        Public Const CURRENT_VERSION As String = "1.55"
        ''' <summary>
        ''' Checked only for length. With an empty name, DoesTableExist reports False, so creation
        ''' steps go on to run their CREATE TABLE, while ColumnExists adds nothing and returns
        ''' False; a Nothing name makes both throw into the handler.
        ''' </summary>
        Public FileName As String
        ''' <summary>
        ''' Shared by every method. ColumnExists and the non-OleDb path of DoesTableExist close it,
        ''' while CheckConnection, WriteVersionToDB and several steps open it when closed, so each
        ''' database call depends on the state the previous call left.
        ''' </summary>
        Private m_dbConnection As System.Data.IDbConnection
        ''' <summary>
        ''' Its DBGetDataTable and DBExecuteSQL run a command against the connection passed in;
        ''' GetInt, GetCurrentVersionInDB, Update027 and the table-creating steps that don't call
        ''' ExecuteNonQuery themselves go through it.
        ''' </summary>
        Private m_dbHelper As ZombieIsland = New ZombieIsland()
        ''' <summary>
        ''' Every catch block in the class hands its exception here; after it returns, the failing
        ''' method falls through to its type's default result (Nothing, False or 0) unless it set
        ''' one first.
        ''' </summary>
        Private m_exceptionHandler As UnexpectedExceptionHandler = New UnexpectedExceptionHandler("DBUpdater")

        ''' <summary>
        ''' Stores the file name and connection without opening the connection; later methods open
        ''' it on demand.
        ''' </summary>
        Public Sub New(ByVal strFileName As String, ByRef conn As System.Data.IDbConnection)
            FileName = strFileName
            m_dbConnection = conn
        End Sub

        ''' <summary>
        ''' Exposes the same field the methods use, so replacing it mid-run changes every later
        ''' command and the OleDb/SqlClient choice made by the ByRefTo helpers.
        ''' </summary>
        Public Property DBConn() As System.Data.IDbConnection
            Get
                Return m_dbConnection
            End Get
            Set(ByVal Value As System.Data.IDbConnection)
                m_dbConnection = Value
            End Set
        End Property

        ''' <summary>
        ''' Stores strVer as the ItemValue of the DBVERSION row in SystemValues, first creating that
        ''' row with value 0 when it is missing, and returns strVer on success or an empty string
        ''' after a failure. Every update step returns this result, so an empty string reaching
        ''' DoUpdate falls to Case Else and stops UpdateLoop.
        ''' </summary>
        Public Function WriteVersionToDB(ByVal strVer As String) As String
            Try
                Dim ptrRow, ptrNew As System.Data.DataRow
                Dim ptrDT As System.Data.DataTable
                Dim ptrCmd As System.Data.IDbCommand
                Dim ptrDA As System.Data.IDataAdapter
                Dim strSQL As String
                Dim strFilter As String

                ' The connection is opened for the fills and the update below and is not closed
                ' here, so it stays open for whatever runs next.
                If m_dbConnection.State = ConnectionState.Closed Then m_dbConnection.Open()
                '<exists>11/13/2009-Modified entire subroutine
                ptrNew = Nothing
                ' Each pass re-reads the whole table. A pass that finds no DBVERSION row inserts
                ' one and the next pass finds it, so a normal run takes one or two passes, and the
                ' row used afterwards is always one read back from the database.
                While True
                    '******************************************
                    '   Create strings holding SQL statements
                    '*************************************
                    strSQL = "Select * from SystemValues"

                    '******************************************
                    '   Get Version Info
                    '*************************************
                    Call ByRefToDbCommand(ptrCmd, strSQL, CommandType.Text)
                    ' The adapter is built around the SELECT; after the loop the last one made is
                    ' reused to send the update for the table it filled.
                    Call ByRefToDbDataAdapter(ptrCmd, ptrDA)
                    ptrDT = New DataTable("SystemValues")
                    ' Fill loads every SystemValues row as Unchanged, so only a row edited
                    ' afterwards is sent by the later Update call.
                    Call ByRefToDbDA(ptrDA, ptrDT)
                    strFilter = "ItemKey = 'DBVERSION'"

                    '********************************************
                    '   If Version Info does not exist then add:
                    '*******************************************
                    'Find DBVERSION Row
                    For Each ptrRow In ptrDT.Rows
                        ' ItemKey is tested for null by name but compared by position, so the
                        ' match expects ItemKey to be the table's first column. Skipping null keys
                        ' first matters because comparing DBNull with a string through = throws.
                        If Not (ptrRow.IsNull("ItemKey")) AndAlso ptrRow(0) = "DBVERSION" Then
                            ptrNew = ptrRow
                            Exit For
                        End If
                    Next
                    ' Leaving the loop only once the row is seen means ptrDT holds the DBVERSION
                    ' row when the update below runs.
                    If ptrNew IsNot Nothing Then
                        Exit While
                    End If

                    ' no Version row
                    Dim ptrAryAddTrans(1) As String
                    ' The key is quoted as a SQL literal and the value left bare, giving VALUES
                    ' ('DBVERSION',0); "0" is one of the versions DoUpdate sends to Update01.
                    ptrAryAddTrans(0) = "'" & "DBVERSION" & "'"
                    ptrAryAddTrans(1) = "0"
                    Dim ptrStrAryAddTrans As String = String.Join(",", ptrAryAddTrans)
                    strSQL = "INSERT INTO [SystemValues]  ([ItemKey], [ItemValue])  " & "VALUES (" & ptrStrAryAddTrans & ")"
                    Call ByRefToDbCommand(ptrCmd, strSQL, CommandType.Text)

                    Try
                        ptrCmd.ExecuteNonQuery()
                    Catch ex As Exception
                        ' A failed insert goes to the outer handler, so no version is returned
                        ' as if it had been stored.
                        Throw
                    End Try
                End While

                '*********************************************
                '   Add or Update Version Info
                '********************************************
                ptrDT.Select(strFilter)
                'row with the same filter has been found, modifying it
                'then batch updating it
                If ptrDT.Rows.Count > 0 Then
                    ' Changing any row marks it Modified, which is what makes the adapter send
                    ' UpdateCommand once. The value sent comes from the parameter, and the WHERE
                    ' clause, not this row, picks the DBVERSION record.
                    ptrDT.Rows(0)("itemvalue") = strVer
                End If
                ' OleDb binds parameters by position with ? as the marker, while SqlClient binds
                ' by name, so the statement is written two ways; the name @ItemValue set below
                ' only matters on the SqlClient path.
                If TypeOf m_dbConnection Is System.Data.OleDb.OleDbConnection Then
                    strSQL = "Update SystemValues set ItemValue = ? where ItemKey = 'DBVERSION'"
                Else
                    strSQL = "Update SystemValues set ItemValue = @ItemValue where ItemKey = 'DBVERSION'"
                End If
                ' ptrCmd now holds the UPDATE command; the adapter still holds the SELECT it was
                ' built from, and ByRefToDbDA installs this command as its UpdateCommand.
                Call ByRefToDbCommand(ptrCmd, strSQL, CommandType.Text)
                ' CreateParameter returns a parameter of the command's own provider, so the same
                ' code serves both branches.
                Dim ptrParam As IDbDataParameter = ptrCmd.CreateParameter()
                ptrParam.ParameterName = "@ItemValue"
                ' A Nothing version is stored as an empty string, which GetCurrentVersionInDB
                ' later returns as "" and DoUpdate matches to no case.
                ptrParam.Value = If(strVer, "")
                ptrCmd.Parameters.Add(ptrParam)

                '*****************************************************
                '   Send version update to Access
                '***************************************************
                Call ByRefToDbDA(ptrDA, ptrDT, ptrCmd)
                Call ByRefToDbComDispose(ptrCmd, ptrDA)
                Return (strVer)

            Catch exThrown As Exception
                ' Empty rather than Nothing marks the failure; either one finds no case in
                ' DoUpdate, so UpdateLoop returns False.
                WriteVersionToDB = ""
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function

        ''' <summary>
        ''' Returns one more than the largest value of fieldName in TableName, found by sorting that
        ''' column descending and reading the first row; an empty table or a null first value gives
        ''' 1. For example, stored IDs 3, 7 and 5 sort as 7, 5, 3 and the result is 8. Table and
        ''' field names are pasted into the SQL text, so they are expected to be plain identifiers
        ''' like the constants PopulateNextIDs passes.
        ''' </summary>
        Private Function GetInt(ByVal TableName As String, ByVal fieldName As String) As Integer
            Dim val As Integer
            Try
                Dim ptrCmd As System.Data.IDbCommand
                Dim ptrDT As System.Data.DataTable
                Dim ptrRow As System.Data.DataRow
                Dim str As String
                str = "select " & fieldName & " from " & TableName & " order by " & fieldName & " desc"
                Call ByRefToDbCommand(ptrCmd, str, CommandType.Text)
                ptrDT = m_dbHelper.DBGetDataTable(m_dbConnection, ptrCmd)
                If ptrDT IsNot Nothing AndAlso ptrDT.Rows.Count > 0 Then
                    ptrRow = ptrDT.Rows(0)
                    If ptrRow.IsNull(0) = False Then
                        ' The stored value is added to 1 through late binding on the row's Object
                        ' value, so a value that can't convert to a number throws and goes to the
                        ' handler.
                        val = ptrRow(fieldName) + 1
                        'dispose of the datatable
                        ptrDT.Dispose()
                        'dispose of the command
                        ptrCmd.Dispose()
                        Return val
                    Else
                        Return 1
                    End If
                Else
                    Return 1
                End If

            Catch exThrown As Exception
                ' After the handler returns, the function yields 0, which PopulateNextIDs then
                ' stores as that table's next ID.
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function

        ''' <summary>
        ''' Returns the trimmed ItemValue of the DBVERSION row, or Nothing when the row is missing
        ''' or its value is null. Trimming strips surrounding spaces so the text compares exactly
        ''' against DoUpdate's cases, and a Nothing result passed to UpdateLoop ends with False.
        ''' </summary>
        Public Function GetCurrentVersionInDB() As String
            Dim ptrDT As DataTable
            Try
                Dim str As String
                Dim bol As Boolean
                Dim strVersion As String
                Dim ptrCmd As IDbCommand
                '<exists>11/13/2009-Modifying version update accuracy
                '******************************************
                '   Create strings holding SQL statements
                '*************************************
                str = "select * from systemvalues where ITEMKEY = 'DBVERSION'"

                '******************************************
                '   Get Version Info
                '*************************************
                Call ByRefToDbCommand(ptrCmd, str, CommandType.Text)
                ' The WHERE clause does the filtering here, unlike WriteVersionToDB, which scans
                ' the whole table itself.
                ptrDT = m_dbHelper.DBGetDataTable(m_dbConnection, ptrCmd)
                If ptrDT IsNot Nothing AndAlso ptrDT.Rows.Count > 0 Then
                    Dim ptrRow As DataRow
                    ptrRow = ptrDT.Rows(0)
                    ' Index 1 is expected to be ItemValue, the column read by name on the next
                    ' line; with SELECT * that depends on the table's column order.
                    If ptrRow.IsNull(1) = False Then
                        strVersion = Trim(ptrRow("itemvalue"))
                        'dispose of the datatable
                        ptrDT.Dispose()
                        'dispose of the command
                        ptrCmd.Dispose()
                        bol = True
                    End If
                End If
                ' strVersion is still Nothing when no usable row was found, and that is what the
                ' caller receives.
                GetCurrentVersionInDB = strVersion
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function

        ''' <summary>
        ''' Reports whether a table named TableName exists, comparing against the OleDb schema's
        ''' table list without regard to case. With an empty FileName it returns False, so callers
        ''' go on to run their CREATE TABLE. For a non-OleDb connection it closes the connection and
        ''' returns True without looking, so every guarded CREATE TABLE is skipped on that path.
        ''' </summary>
        Private Function DoesTableExist(ByVal TableName As String) As Boolean
            Try
                If FileName.Length > 0 Then
                    Call CheckConnection()

                    ' The four restrictions filter by catalog, schema, table name and table type;
                    ' only the type is set, so all objects of type TABLE come back and views and
                    ' system tables are left out.
                    Dim objArr As Object() = New Object(3) {Nothing, Nothing, Nothing, Nothing}
                    objArr(3) = "TABLE"

                    If TypeOf (m_dbConnection) Is OleDbConnection Then
                        Dim dt As DataTable = CType(m_dbConnection, System.Data.OleDb.OleDbConnection).GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, objArr)
                        Dim row As DataRow
                        For Each row In dt.Rows
                            ' String.Compare with ignoreCase True, so "ssgs" matches a table named
                            ' "SSGs".
                            If String.Compare(CType(row("TABLE_NAME"), String), TableName, True) = 0 Then
                                Return True
                            End If
                        Next
                        Return False
                    Else
                        m_dbConnection.Close()
                        Return True
                    End If
                End If
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function

        ''' <summary>
        ''' Opens the shared connection only when its state is Closed; any other state is left
        ''' alone.
        ''' </summary>
        Private Function CheckConnection() As Boolean
            Try
                If m_dbConnection.State = ConnectionState.Closed Then
                    m_dbConnection.Open()

                End If
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function

        ''' <summary>
        ''' Adds FieldName to TableName with the given SQL type when the table lacks that column,
        ''' and returns True only when it added it; an existing column, an empty FileName or a
        ''' failure all give False. Update050 and Update0150 use that to fill a column's values just
        ''' once, on the run that creates it. When the check completes, the connection is closed
        ''' before returning.
        ''' </summary>
        Private Function ColumnExists(ByVal TableName As String, ByVal FieldName As String, ByVal columnType As String) As Boolean
            Dim ptrDT As New DataTable("Table")
            Dim strVersusQueryString As String
            Try

                If FileName.Length > 0 Then
                    Dim ptrCmd As IDbCommand
                    CheckConnection()
                    ' Selecting every row just to learn the column names reads the whole table;
                    ' the filled DataTable's columns mirror the table's schema.
                    strVersusQueryString = "select * from " & TableName
                    Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)

                    Dim da As IDbDataAdapter
                    Call ByRefToDbDataAdapter(ptrCmd, da)

                    Call ByRefToDbDA(da, ptrDT)

                    Dim ptrColumns As DataColumnCollection = ptrDT.Columns

                    If ptrColumns.Contains(FieldName) = False Then
                        ' Identifiers and type are spliced into the DDL, so columnType can carry a
                        ' size: ("Programs", "Name", "VARCHAR(50)") becomes "Alter table Programs
                        ' add Name VARCHAR(50)".
                        strVersusQueryString = "Alter table " & TableName & " add " & FieldName & " " & columnType
                        Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                        ptrCmd.ExecuteNonQuery()
                        ColumnExists = True
                    End If
                    Call ByRefToDbComDispose(ptrCmd, da)
                    ' Closing here is why steps that run a statement right after a ColumnExists
                    ' call open the connection again first.
                    m_dbConnection.Close()
                End If

            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function

        ''' <summary>
        ''' Fills priam, indexed by table type, with the next free ID of each table, one GetInt call
        ''' per entry. Every call queries through this instance's connection, and a table whose
        ''' lookup fails gets 0 from GetInt while the remaining entries are still filled.
        ''' </summary>
        Public Sub PopulateNextIDs(ByRef priam As IMMSSystem, ByVal ptrCon As System.Data.IDbConnection)
            Try
                ' Some table names differ from their type names, such as Locations for Sites and
                ' FlowMeters for FlowSensors; the max-plus-one rule holds only when the named
                ' column is the table's numeric key.
                priam(IMMSEnums.TableType.Systems_tt_e) = GetInt("Systems", "SystemID")
                priam(IMMSEnums.TableType.Controllers_tt_e) = GetInt("Controllers", "ControllerID")
                priam(IMMSEnums.TableType.Sites_tt_e) = GetInt("Locations", "LocationID")
                priam(IMMSEnums.TableType.OffDates_tt_e) = GetInt("OffDates", "OffDateID")
                priam(IMMSEnums.TableType.Notes_tt_e) = GetInt("Notes", "NoteID")
                priam(IMMSEnums.TableType.Events_tt_e) = GetInt("Events", "EventID")
                priam(IMMSEnums.TableType.Alarm_tt_e) = GetInt("Alarms", "AlarmID")
                priam(IMMSEnums.TableType.NonWaterWindow_tt_e) = GetInt("NonWaterWindows", "NONWWID")
                priam(IMMSEnums.TableType.Programs_tt_e) = GetInt("Programs", "ProgramID")
                priam(IMMSEnums.TableType.Stations_tt_e) = GetInt("Stations", "StationID")
                priam(IMMSEnums.TableType.RunTimes_tt_e) = GetInt("RunTimes", "RunTimeID")
                priam(IMMSEnums.TableType.StartTimes_tt_e) = GetInt("StartTimes", "StartTimeID")
                priam(IMMSEnums.TableType.SSGs_tt_e) = GetInt("SSGS", "SSGID")
                priam(IMMSEnums.TableType.CustMans_tt_e) = GetInt("CUSTOMMANUALS", "CUSTOMMANUALID")
                priam(IMMSEnums.TableType.CustMansEvents_tt_e) = GetInt("CUSTOMMANUALEVENTS", "EventID")

                priam(IMMSEnums.TableType.ACCNonWaterWindow_tt_e) = GetInt("ACCNonWaterWindows", "ID")

                priam(IMMSEnums.TableType.RunTimesSSGs_tt_e) = GetInt("RunTimesSSGs", "RunTimeID")
                priam(IMMSEnums.TableType.ACCSensors_tt_e) = GetInt("ACCSensors", "SensorID")
                priam(IMMSEnums.TableType.ACCSensorResponses_tt_e) = GetInt("ACCSensorResponses", "ACCSensorResponseID")
                priam(IMMSEnums.TableType.SSGMembers_tt_e) = GetInt("SSGMembers", "SSGMemberID")
                priam(IMMSEnums.TableType.FlowSensors_tt_e) = GetInt("FlowMeters", "ID")

            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Sub

        ''' <summary>
        ''' Steps strVer toward CURRENT_VERSION by calling DoUpdate, which overwrites strVer with
        ''' the version each step reports, and returns True once they match or False as soon as
        ''' DoUpdate refuses. For example, "1.52" runs Update0153, Update0154 and Update0155 in
        ''' turn, becoming "1.53", "1.54" and "1.55", and the loop ends. A version that is already
        ''' current runs nothing and returns True.
        ''' </summary>
        Public Function UpdateLoop(ByVal strVer As String) As Boolean
            ' Plain string inequality. A step that fails leaves Nothing or an empty string in
            ' strVer, so the next DoUpdate refuses it instead of the same step repeating.
            While strVer <> CURRENT_VERSION
                If Not DoUpdate(strVer) Then

                    Return False
                End If
            End While
            Return True
        End Function

        ''' <summary>
        ''' Runs the single step keyed by the exact text of ptrVer and writes that step's returned
        ''' version back through ByRef. It returns True whenever a step ran, even one that failed,
        ''' and False only for a missing connection or an unrecognised version. "1.1" runs Update03
        ''' and leaves "1.2", which on the next call selects Update04.
        ''' </summary>
        Public Function DoUpdate(ByRef ptrVer As String) As Boolean
            ' Without a connection no step can run, and returning False here ends UpdateLoop at
            ' once.
            If m_dbConnection Is Nothing Then
                Return False
            End If
            ' Cases are literal strings, so "1.5" and "1.50" select different steps and a value
            ' such as "1.05" matches nothing. "0" is the value WriteVersionToDB seeds; "1" and
            ' "1.0" are accepted with it for the first step.
            Select Case ptrVer
                Case "0", "1", "1.0"
                    ptrVer = Update01()
                    Return True
                Case "1.1"
                    ptrVer = Update03()
                    Return True
                Case "1.2"
                    ptrVer = Update04()
                    Return True
                Case "1.3"
                    ptrVer = Update05()
                    Return True
                Case "1.4"
                    ptrVer = Update06()
                    Return True
                Case "1.5"
                    ptrVer = Update07()
                    Return True
                Case "1.6"
                    ptrVer = Update08()
                    Return True
                Case "1.7"
                    ptrVer = Update09()
                    Return True
                Case "1.8"
                    ptrVer = Update010()
                    Return True
                Case "1.9"
                    ptrVer = Update011()
                    Return True
                Case "1.10"
                    ptrVer = Update012()
                    Return True
                Case "1.11"
                    ptrVer = Update013()
                    Return True
                Case "1.12"
                    ptrVer = Update014()
                    Return True
                Case "1.13"
                    ptrVer = Update015()
                    Return True
                Case "1.14"
                    ptrVer = Update016()
                    Return True
                Case "1.15"
                    ptrVer = Update017()
                    Return True
                Case "1.16"
                    ptrVer = Update018()
                    Return True
                Case "1.17"
                    ptrVer = Update019()
                    Return True
                Case "1.18"
                    ptrVer = Update020()
                    Return True
                Case "1.19"
                    ptrVer = Update021()
                    Return True
                Case "1.20"
                    ptrVer = Update022()
                    Return True
                Case "1.21"
                    ptrVer = Update023()
                    Return True
                Case "1.22"
                    ptrVer = Update024()
                    Return True
                Case "1.23"
                    ptrVer = Update025()
                    Return True
                Case "1.24"
                    ptrVer = Update026()
                    Return True
                Case "1.25"
                    ptrVer = Update027()
                    Return True
                Case "1.26"
                    ptrVer = Update028()
                    Return True
                Case "1.27"
                    ptrVer = Update029()
                    Return True
                Case "1.28"
                    ptrVer = Update030()
                    Return True
                Case "1.29"
                    ptrVer = Update031()
                    Return True
                Case "1.30"
                    ptrVer = Update032()
                    Return True
                Case "1.31"
                    ptrVer = Update033()
                    Return True
                Case "1.32"
                    ptrVer = Update034()
                    Return True
                Case "1.33"
                    ptrVer = Update035()
                    Return True
                Case "1.34"
                    ptrVer = Update036()
                    Return True
                Case "1.35"
                    ptrVer = Update037()
                    Return True
                Case "1.36"
                    ptrVer = Update038()
                    Return True
                Case "1.37"
                    ptrVer = Update039()
                    Return True
                Case "1.38"
                    ptrVer = Update040()
                    Return True
                Case "1.39"
                    ptrVer = Update041()
                    Return True
                Case "1.40"
                    ptrVer = Update042()
                    Return True
                Case "1.41"
                    ptrVer = Update043()
                    Return True
                Case "1.42"
                    ptrVer = Update044()
                    Return True
                Case "1.43"
                    ptrVer = Update045()
                    Return True
                Case "1.44"
                    ptrVer = Update046()
                    Return True
                Case "1.45"
                    ptrVer = Update047()
                    Return True
                Case "1.46"
                    ptrVer = Update048()
                    Return True
                Case "1.47"
                    ptrVer = Update049()
                    Return True
                Case "1.48"
                    ptrVer = Update050()
                    Return True
                Case "1.49"
                    ' Steps are keyed by the version they start from, not by method name: "1.49"
                    ' runs Update0150 and "1.50" runs Update051.
                    ptrVer = Update0150()
                    Return True
                Case "1.50"
                    ptrVer = Update051()
                    Return True
                Case "1.51"
                    ptrVer = Update052()
                    Return True
                Case "1.52"
                    ptrVer = Update0153()
                    Return True
                Case "1.53"
                    ptrVer = Update0154()
                    Return True
                Case "1.54"
                    ' Update0155 writes CURRENT_VERSION rather than a literal, so this is the last
                    ' case reached while that constant is "1.55".
                    ptrVer = Update0155()
                    Return True
                ' A Nothing or empty version also lands here, which is how a failed step ends
                ' UpdateLoop.
                Case Else

            End Select
            Return False

        End Function

        '*************************************************
        '   160 Comp Release
        '************************************************
        ''' <summary>
        ''' Version 1.53 to 1.54
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Adds Change Log table</remarks>
        Public Function Update0154() As String
            ' On a non-OleDb connection DoesTableExist reports the table as present, so only the
            ' version is written. On OleDb the table gets an auto-numbered ID as its primary key.
            Try
                If Not (DoesTableExist("FlowUnitsChangeLog")) Then
                    Dim strCreateTable As String = "CREATE TABLE FlowUnitsChangeLog (ID IDENTITY, " & _
                    "ChangeDate DATE, TableName CHAR(150), OldUnits INTEGER, NewUnits INTEGER, CONSTRAINT PkKey PRIMARY KEY (ID))"
                    ' The object made by New is replaced through ByRefToDbCommand's ByRef
                    ' parameter with one already bound to the connection; the next line sets that
                    ' binding again with the OleDb type.
                    Dim ptrCommand As New OleDbCommand
                    Call ByRefToDbCommand(ptrCommand, strCreateTable, CommandType.Text)
                    ptrCommand.Connection = CType(m_dbConnection, OleDbConnection)
                    ' ExecuteNonQuery fails on a closed connection, so the state is checked right
                    ' before it.
                    If m_dbConnection.State <> Data.ConnectionState.Open Then
                        m_dbConnection.Open()
                    End If
                    ptrCommand.ExecuteNonQuery()
                End If

                ' Written even when the table already existed, so repeating this step only records
                ' 1.54 again.
                Return WriteVersionToDB("1.54")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '************************************************
        '   155 Comp Relase
        '************************************************
        ''' <summary>
        ''' Version 1.52 to 1.53
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Update PhoneNumber Size to 100 characters </remarks>
        Private Function Update0153() As String
            ' The ALTER runs with no existence check, so it runs again if this step repeats. The
            ' command and connection are used as OleDb types, so on a SqlClient connection this
            ' step fails into the handler and returns Nothing.
            Try
                Dim strModifyFieldType As String = "ALTER TABLE Locations ALTER COLUMN PhoneNumber CHAR(100); "
                Dim ptrCommand As New OleDbCommand
                Call ByRefToDbCommand(ptrCommand, strModifyFieldType, CommandType.Text)
                ptrCommand.Connection = CType(m_dbConnection, OleDbConnection)
                If m_dbConnection.State <> Data.ConnectionState.Open Then
                    m_dbConnection.Open()
                End If
                ptrCommand.ExecuteNonQuery()

                Return WriteVersionToDB("1.53")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '******************************************************
        '  153 Comp Release
        '******************************************************
        ''' <summary>
        ''' Version 1.51 to 1.52
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>add SSGID Field to History Events table</remarks>
        Private Function Update052() As String
            ' The ColumnExists result is not acted on, so the version is written whether the
            ' column was added now or on an earlier run.
            Try

                If ColumnExists("HistoricalEvents", "SSGID", "INTEGER") Then
                End If
                Return WriteVersionToDB("1.52")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '******************************************************************************
        '   152 Comp Release
        '*****************************************************************************
        ''' <summary>
        ''' Version 1.50 to 1.51
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Add Controller and Program Level Historical Flow Tables</remarks>
        Private Function Update051() As String
            ' Both tables share one layout apart from the ControllerID or ProgramID column, each
            ' is created only when absent, and both run through the helper's DBExecuteSQL rather
            ' than ExecuteNonQuery.
            Try
                Dim strCreateStatement As String
                Dim ptrCommand As OleDbCommand
                If Not (DoesTableExist("ACCControllerLevelFlowHistories")) Then
                    ' CommDate and CommTime are both DATE columns; IDENTITY makes ID auto-numbered
                    ' and the PkKey constraint makes it the primary key.
                    strCreateStatement = "CREATE TABLE ACCControllerLevelFlowHistories (ID IDENTITY, " & _
                        "CommDate DATE, CommTime DATE, ControllerID INTEGER, " & _
                      "TodayFlow FLOAT, YesterdayFlow FLOAT, ThisWeekFlow FLOAT, LastWeekFlow FLOAT, ThisMonthFlow FLOAT, LastMonthFlow FLOAT, ThisYearFlow FLOAT, LastYearFlow FLOAT, CONSTRAINT PkKey PRIMARY KEY (ID))"
                    Call ByRefToDbCommand(ptrCommand, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrCommand, False)

                End If

                ' <exists>11/11/2009-Added new table for program level flows</exists>
                '<justification>Needed new database tables and functionality</justification>
                If Not (DoesTableExist("ACCProgramLevelFlowHistories")) Then
                    strCreateStatement = "CREATE TABLE ACCProgramLevelFlowHistories (ID IDENTITY, " & _
                        "CommDate DATE, CommTime DATE, ProgramID INTEGER, " & _
                      "TodayFlow FLOAT, YesterdayFlow FLOAT, ThisWeekFlow FLOAT, LastWeekFlow FLOAT, ThisMonthFlow FLOAT, LastMonthFlow FLOAT, ThisYearFlow FLOAT, LastYearFlow FLOAT, CONSTRAINT PkKey PRIMARY KEY (ID))"
                    ' ByRefToDbCommand replaces ptrCommand with a new command, so the first
                    ' table's command object is not reused for the second.
                    Call ByRefToDbCommand(ptrCommand, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrCommand, False)
                End If


                Return WriteVersionToDB("1.51")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function


        '******************************************************************************
        '   151 Comp Release
        '*****************************************************************************
        ''' <summary>
        ''' Version 1.49 to 1.50
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Update Comm Enabled to 1 or 0</remarks>
        Private Function Update0150() As String
            ' CommEnabled is set to 1 on every row only on the run that adds the column. If the
            ' column already existed, ColumnExists returns False and the stored values are kept,
            ' so repeating the step does not reset values already saved.
            Try
                Dim ptrCommand As New OleDbCommand
                Dim strModifyFieldValue As String
                If ColumnExists("Locations", "CommEnabled", "BIT") Then
                    strModifyFieldValue = "Update Locations set CommEnabled = 1"
                    Call ByRefToDbCommand(ptrCommand, strModifyFieldValue, CommandType.Text)
                    ptrCommand.Connection = CType(m_dbConnection, OleDbConnection)
                    ' ColumnExists closed the connection before returning, so it has to be opened
                    ' again for the UPDATE.
                    If m_dbConnection.State <> Data.ConnectionState.Open Then
                        m_dbConnection.Open()
                    End If
                    ptrCommand.ExecuteNonQuery()
                End If
                ' The same variable is reused; ByRefToDbCommand gives it a fresh command for the
                ' Controllers statement.
                If ColumnExists("Controllers", "CommEnabled", "BIT") Then
                    strModifyFieldValue = "Update Controllers set CommEnabled = 1"
                    Call ByRefToDbCommand(ptrCommand, strModifyFieldValue, CommandType.Text)
                    ptrCommand.Connection = CType(m_dbConnection, OleDbConnection)
                    If m_dbConnection.State <> Data.ConnectionState.Open Then
                        m_dbConnection.Open()
                    End If
                    ptrCommand.ExecuteNonQuery()
                End If
                Return WriteVersionToDB("1.50")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '******************************************************************************
        '   150 Comp Release
        '*****************************************************************************
        ''' <summary>
        ''' Version 1.48 to 1.49
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Change Text Fields in Historical Events to Double</remarks>
        Private Function Update050() As String
            ' WaterFlowSetting is set to -1 only when just added, and the two type changes each
            ' sit in their own empty catch, so a column that is missing or cannot be converted is
            ' passed over and the version is still written.
            Try
                Dim ptrCommand As New OleDbCommand
                Dim strModifyFieldType As String

                If ColumnExists("HistoricalEvents", "WaterFlowSetting", "INTEGER") Then
                    ' Fills every existing row of the new column at once, so rows that existed
                    ' before the column hold -1 instead of null.
                    strModifyFieldType = "Update HistoricalEvents set WaterFlowSetting = -1 "
                    Call ByRefToDbCommand(ptrCommand, strModifyFieldType, CommandType.Text)
                    ptrCommand.Connection = CType(m_dbConnection, OleDbConnection)
                    ' Opens the connection again after ColumnExists closed it.
                    If m_dbConnection.State <> Data.ConnectionState.Open Then
                        m_dbConnection.Open()
                    End If
                    ptrCommand.ExecuteNonQuery()
                End If
                Try
                    strModifyFieldType = "ALTER TABLE HistoricalEvents ALTER COLUMN WaterFlow FLOAT; "
                    ptrCommand = New OleDbCommand
                    Call ByRefToDbCommand(ptrCommand, strModifyFieldType, CommandType.Text)
                    ptrCommand.Connection = CType(m_dbConnection, OleDbConnection)
                    If m_dbConnection.State <> Data.ConnectionState.Open Then
                        m_dbConnection.Open()
                    End If
                    ptrCommand.ExecuteNonQuery()
                Catch ex As Exception
                End Try

                Try
                    strModifyFieldType = "ALTER TABLE HistoricalEvents ALTER COLUMN Duration FLOAT; "
                    ptrCommand = New OleDbCommand
                    Call ByRefToDbCommand(ptrCommand, strModifyFieldType, CommandType.Text)
                    ptrCommand.Connection = CType(m_dbConnection, OleDbConnection)
                    If m_dbConnection.State <> Data.ConnectionState.Open Then
                        m_dbConnection.Open()
                    End If
                    ptrCommand.ExecuteNonQuery()
                Catch ex As Exception

                End Try

                Return WriteVersionToDB("1.49")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '******************************************************************************
        '   149 Comp Release
        '*****************************************************************************
        ''' <summary>
        ''' Version 1.47 to 1.48
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Add New Field for Backup Tracking</remarks>
        Private Function Update049() As String
            ' Adds Systems.BackupTime with the Date type when it is missing; nothing else changes.
            Try
                ColumnExists("Systems", "BackupTime", "Date")

                Return WriteVersionToDB("1.48")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '******************************************************************************
        '   148 Comp Release
        '*****************************************************************************

        ''' <summary>
        ''' Version 1.46 to 1.47
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Add New tables for Comm Reports</remarks>
        Private Function Update048() As String
            ' Each of the four tables is checked separately, so a run stopped part-way creates
            ' only the ones still missing next time. CommReportID in the other three tables is a
            ' plain INTEGER with no foreign-key constraint.
            Try
                Dim strCreateStatement As String
                Dim ptrCommand As OleDbCommand
                '1. Create CommReports table
                If Not (DoesTableExist("CommReports")) Then
                    strCreateStatement = "CREATE TABLE CommReports (ID IDENTITY, " & _
                  "ReportDate DATE, ReportTime DATE, Description CHAR(255), TransmissionType INTEGER, CONSTRAINT PkKey PRIMARY KEY (ID))"
                    Call ByRefToDbCommand(ptrCommand, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrCommand, False)
                End If

                '2. Create CommFailureItems table
                If Not (DoesTableExist("CommFailureItems")) Then
                    strCreateStatement = "CREATE TABLE CommFailureItems (ID IDENTITY, " & _
                  "LocalID INTEGER, CommReportID INTEGER, ItemTime DATE, Command CHAR(255), RootCommand CHAR(255), " & _
                  "SiteID INTEGER, ControllerID INTEGER,ControllerName CHAR(100), " & _
                  "SiteName CHAR(100), " & _
                  "CONSTRAINT PkKey PRIMARY KEY (ID))"
                    Call ByRefToDbCommand(ptrCommand, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrCommand, False)
                End If

                '3. Create CommListenerItems table
                If Not (DoesTableExist("CommListenerItems")) Then
                    strCreateStatement = "CREATE TABLE CommListenerItems (ID IDENTITY, " & _
                     "LocalID INTEGER, CommReportID INTEGER, CommMSGType INTEGER, ItemTime DATE, " & _
                     " SiteID INTEGER, ControllerID INTEGER, " & _
                     " SiteName CHAR(100), ControllerName CHAR(100), ItemText CHAR(255), Indentation INTEGER, CONSTRAINT PkKey PRIMARY KEY (ID))"
                    Call ByRefToDbCommand(ptrCommand, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrCommand, False)
                End If

                '4. Create CommSimpleSummary Table
                If Not (DoesTableExist("CommSimpleSummaries")) Then
                    strCreateStatement = "CREATE TABLE CommSimpleSummaries (ID IDENTITY, " & _
                    "CommReportID INTEGER,  IsAutoSync BIT, MainCommand CHAR(255), TotalFailures INTEGER, CONSTRAINT PkKey PRIMARY KEY (ID))"
                    Call ByRefToDbCommand(ptrCommand, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrCommand, False)
                End If
                Return WriteVersionToDB("1.47")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '******************************************************************************
        '   147 Comp Release
        '*****************************************************************************
        ''' <summary>
        ''' Version 1.45 to 1.46
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Add New field ACCSensors table for Sensor Port</remarks>
        Private Function Update047() As String
            ' Port is an INTEGER column added to each table only where it is missing.
            Try

                ColumnExists("ACCSensors", "Port", "INTEGER")

                ColumnExists("FlowMeters", "Port", "INTEGER")

                Return WriteVersionToDB("1.46")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function


        '*********************************************************************************
        '  146  Comp Release
        '********************************************************************************
        ''' <summary>
        ''' Version 1.44 to 1.45
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Add New Field to ACCSensor Table for Sensor Location</remarks>
        Private Function Update046() As String
            ' Adds the same three INTEGER columns, SensorLocation, Address and DomId, that
            ' Update045 adds to FlowMeters.
            Try
                ColumnExists("ACCSensors", "SensorLocation", "INTEGER")
                ColumnExists("ACCSensors", "Address", "INTEGER")
                ColumnExists("ACCSensors", "DomId", "INTEGER")

                Return WriteVersionToDB("1.45")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '******************************************************************************************
        '     145 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.43 to 1.44
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks> Add Address to FlowMeter Table </remarks>
        Private Function Update045() As String
            ' Each INTEGER column is added only when FlowMeters lacks it, so a partly done earlier
            ' run is completed.
            Try

                ColumnExists("FlowMeters", "Address", "INTEGER")

                ColumnExists("FlowMeters", "DomId", "INTEGER")

                ColumnExists("FlowMeters", "SensorLocation", "INTEGER")

                Return WriteVersionToDB("1.44")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function

        '**********************************************************************************
        '   144 Comp Release
        '*********************************************************************************
        ''' <summary>
        ''' Version 1.42 to 1.43
        ''' </summary>
        ''' <returns></returns>
        Private Function Update044() As String
            ' Adds UseDaylightSavingsTime to Controllers as a BIT column when missing.
            Try

                ColumnExists("Controllers", "UseDaylightSavingsTime", "BIT")

                Return WriteVersionToDB("1.43")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function
        '************************************************************************************************
        '   143 Comp Release
        '************************************************************************************************
        ''' <summary>
        ''' Version 1.41 to 1.42
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update043() As String
            ' Adds WaterFlowUnit to Systems as an INTEGER column when missing.
            Try

                ColumnExists("Systems", "WaterFlowUnit", "INTEGER")

                Return WriteVersionToDB("1.42")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function
        '*****************************************************************************************
        '  142 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.40 to 1.41
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update042() As String
            ' Adds X10 to Runtimes as a BIT column when missing.
            Try

                ColumnExists("Runtimes", "X10", "BIT")

                Return WriteVersionToDB("1.41")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function
        '*****************************************************************************************
        '  141 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.39 to 1.40
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update041() As String
            ' The period is INTEGER while the start time and the last sync date and time are DATE
            ' columns; each is added only when missing.
            Try

                ColumnExists("Systems", "AlarmSyncPeriod", "INTEGER")
                ColumnExists("Systems", "AlarmSyncStartTime", "DATE")
                ColumnExists("Systems", "LastAlarmSyncDate", "DATE")
                ColumnExists("Systems", "LastAlarmSyncTime", "DATE")

                Return WriteVersionToDB("1.40")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function
        '*****************************************************************************************
        '  140 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.38 to 1.39
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update040() As String
            ' Replaces the ReportDate column of ACCFlowDetailPoints, which Update039 added as
            ' VARCHAR(50), with a Date column. Dropping the column discards its stored text, so
            ' the column comes back empty. This step returns ret, which is still Nothing after a
            ' failure.
            Dim strVersusQueryString As String
            Dim ptrCmd As IDbCommand
            Dim ret As String
            Try
                ' The DROP is unguarded and needs the connection already open, as the previous
                ' step's WriteVersionToDB leaves it. If the column is absent the exception goes to
                ' the outer handler, no version is written and UpdateLoop stops with the database
                ' still at 1.38.
                strVersusQueryString = "ALTER TABLE ACCFlowDetailPoints DROP COLUMN ReportDate"
                Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                ptrCmd.ExecuteNonQuery()

                ' ColumnExists now finds the column gone and adds it back with the Date type.
                ColumnExists("ACCFlowDetailPoints", "ReportDate", "Date")

                ret = WriteVersionToDB("1.39")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
            Return ret
        End Function

        '*****************************************************************************************
        '  139 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.37 to 1.38
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update039() As String
            ' Drops ACCFlowDetailReports if present, drops DayReportID from ACCFlowDetailPoints
            ' while ignoring any error, and adds ReportDate as VARCHAR(50); these are the two
            ' tables Update037 creates.
            Dim strVersusQueryString As String
            Dim ptrCmd As IDbCommand
            Dim ptrCmd2 As IDbCommand
            Dim ret As String
            Try
                If DoesTableExist("ACCFlowDetailReports") Then
                    'drop the table

                    strVersusQueryString = "DROP TABLE ACCFlowDetailReports"
                    Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                    ptrCmd.ExecuteNonQuery()
                End If

                strVersusQueryString = "ALTER TABLE ACCFlowDetailPoints DROP COLUMN DayReportID"
                ' A missing DayReportID column, such as one already dropped by an earlier run, is
                ' ignored so the step still finishes.
                Try
                    Call ByRefToDbCommand(ptrCmd2, strVersusQueryString, CommandType.Text)
                    ptrCmd2.ExecuteNonQuery()

                Catch ex As Exception

                End Try


                ColumnExists("ACCFlowDetailPoints", "ReportDate", "VARCHAR(50)")

                ret = WriteVersionToDB("1.38")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
            Return ret
        End Function

        '*****************************************************************************************
        '  138 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.36 to 1.37
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update038() As String
            ' Creates ACCFlowSummary only when absent; every period figure is stored as VARCHAR
            ' text rather than a number.
            Dim strVersusQueryString As String
            Dim ptrCmd As IDbCommand
            Dim ret As String
            Try
                If Not (DoesTableExist("ACCFlowSummary")) Then
                    strVersusQueryString = "CREATE TABLE ACCFlowSummary (ID IDENTITY, " & _
                        "Site VARCHAR(150), Controller VARCHAR(150), Today VARCHAR(50), " & _
                        "Yesterday VARCHAR(50), ThisWeek VARCHAR(50), LastWeek VARCHAR(50), " & _
                        "ThisMonth VARCHAR(50), LastMonth VARCHAR(50), ThisYear VARCHAR(50), " & _
                        "LastYear VARCHAR(50), CONSTRAINT PkKey PRIMARY KEY (ID))"
                    Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                    ptrCmd.ExecuteNonQuery()

                End If
                ret = WriteVersionToDB("1.37")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
            Return ret
        End Function

        '*****************************************************************************************
        '  137 Comp Release
        '*****************************************************************************************

        ''' <summary>
        ''' Version 1.35 to 1.36
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update037() As String
            ' Each table is created only when absent, and each CREATE gets its own command
            ' variable.
            Dim strVersusQueryString As String
            Dim ptrCmd As IDbCommand
            Dim ptrCmd2 As IDbCommand
            Dim ret As String
            Try
                If Not (DoesTableExist("ACCFlowDetailPoints")) Then
                    strVersusQueryString = "CREATE TABLE ACCFlowDetailPoints (PointID IDENTITY, " & _
                        "DayReportID INTEGER, SiteID INTEGER, ControllerID INTEGER, Flow FLOAT, MinuteVal INTEGER, CONSTRAINT PkKey PRIMARY KEY (PointID))"
                    Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                    ptrCmd.ExecuteNonQuery()

                End If
                If Not (DoesTableExist("ACCFlowDetailReports")) Then
                    strVersusQueryString = "CREATE TABLE ACCFlowDetailReports (ReportID IDENTITY, " & _
                        "SiteID INTEGER, ControllerID INTEGER, ReportDate Date, CONSTRAINT PkKey PRIMARY KEY (ReportID))"
                    Call ByRefToDbCommand(ptrCmd2, strVersusQueryString, CommandType.Text)
                    ptrCmd2.ExecuteNonQuery()

                End If
                ret = WriteVersionToDB("1.36")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
            Return ret
        End Function

        '*****************************************************************************************
        '  136 Comp Release
        '*****************************************************************************************
        'reporting changes: added an overview report table and generation code

        ''' <summary>
        ''' Version 1.34 to 1.35
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update036() As String
            ' Creates OverviewReport only when absent; dates, times, run time and flow are all
            ' VARCHAR columns.
            Dim strVersusQueryString As String
            Dim ptrCmd As IDbCommand
            Dim ret As String
            Try
                If Not (DoesTableExist("OverviewReport")) Then
                    strVersusQueryString = "CREATE TABLE OverviewReport (ID IDENTITY, " & _
                        "EventType VARCHAR(50), SiteName VARCHAR(150), ControllerName VARCHAR(150), " & _
                        "StationName VARCHAR(150), StartDate VARCHAR(100), StartTime VARCHAR(100), " & _
                        "EndTime VARCHAR(100), RunTime VARCHAR(50), Description VARCHAR(250), Mode VARCHAR(50), EstimatedFlow VARCHAR(50), CONSTRAINT PkKey PRIMARY KEY (ID))"
                    Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                    ptrCmd.ExecuteNonQuery()

                End If
                ret = WriteVersionToDB("1.35")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
            Return ret
        End Function
        '*****************************************************************************************
        '  135 Comp Release
        '*****************************************************************************************

        ''' <summary>
        ''' Version 1.33 to 1.34
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update035() As String
            ' Adds RetrievedTime to Controllers as VARCHAR(250) text when missing.
            Try

                ColumnExists("Controllers", "RetrievedTime", "VARCHAR(250)")


                Return WriteVersionToDB("1.34")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '  134 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.32 to 1.33
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update034() As String
            ' Each ColumnExists call is independent, so columns already present are left alone and
            ' only the rest are added.
            Try

                ColumnExists("Alarms", "ACCProgramID", "INTEGER")
                ColumnExists("Alarms", "ACCDescriptionCode", "INTEGER")
                ColumnExists("Alarms", "ACCReasonCode", "INTEGER")
                ColumnExists("Alarms", "ACCModeCode", "INTEGER")

                Return WriteVersionToDB("1.33")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '   133 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.31 to 1.32
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update033() As String
            ' Adds FlowDesignation to Stations as an INTEGER column when missing.
            Try

                ColumnExists("Stations", "FlowDesignation", "INTEGER")


                Return WriteVersionToDB("1.32")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '   132 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.30 to 1.31
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update032() As String
            ' Adds four VARCHAR(50) contact fields to Controllers, each only when missing.
            Try

                ColumnExists("Controllers", "ContactInfo1", "VARCHAR(50)")
                ColumnExists("Controllers", "ContactInfo2", "VARCHAR(50)")
                ColumnExists("Controllers", "ContactInfo3", "VARCHAR(50)")
                ColumnExists("Controllers", "ContactInfo4", "VARCHAR(50)")

                Return WriteVersionToDB("1.31")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '    131 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.29 to 1.30
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update031() As String
            ' Adds IntervalOddEvenExclusion to Programs with the BYTE type when missing.
            Try

                ColumnExists("Programs", "IntervalOddEvenExclusion", "BYTE")


                Return WriteVersionToDB("1.30")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '	130 Comp Release
        '*****************************************************************************************

        ''' <summary>
        ''' Version  1.28 to 1.29
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update030() As String
            ' Adds the PMV1 and PMV2 location type columns to Controllers, next to the setting
            ' type columns from Update018.
            Try

                ColumnExists("Controllers", "PMV1LocationType", "INTEGER")
                ColumnExists("Controllers", "PMV2LocationType", "INTEGER")


                Return WriteVersionToDB("1.29")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '	129 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version  1.27 to 1.28
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update029() As String
            ' Adds ACCHardwirePort to Systems as an INTEGER column when missing.
            Try

                ColumnExists("Systems", "ACCHardwirePort", "INTEGER")


                Return WriteVersionToDB("1.28")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '	128 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.26 to 1.27
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>This adds IntervalOnOffPattern and OddEvenOnOffPattern to Programs</remarks>
        Private Function Update028() As String
            ' Both pattern columns are VARCHAR(31), the same width as the DailySchedule CHAR(31)
            ' column in ACCNonWaterWindows.
            Try

                ColumnExists("Programs", "IntervalOnOffPattern", "VARCHAR(31)")
                ColumnExists("Programs", "OddEvenOnOffPattern", "VARCHAR(31)")


                Return WriteVersionToDB("1.27")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '	127 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.25 to 1.26
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update027() As String
            ' Loads the controllers table and tests each Sensor4 name with TableColumnExists; only
            ' a name missing from that load is passed to ColumnExists, which checks again before
            ' altering.
            Dim ptrDT As System.Data.DataTable

            Dim cmd As System.Data.OleDb.OleDbCommand

            Try

                ' ByRefToDbCommand already binds the command; the next line repeats that with an
                ' OleDb cast, so a SqlClient connection ends this step in the handler.
                Call ByRefToDbCommand(cmd, "select * from controllers", CommandType.Text)

                cmd.Connection = CType(DBConn, System.Data.OleDb.OleDbConnection)

                ' DBConn is the same connection as m_dbConnection; the table is used only for its
                ' column list.
                ptrDT = m_dbHelper.DBGetDataTable(DBConn, cmd)
                If TableColumnExists("Sensor4Response", ptrDT) = False Then
                    ColumnExists("Controllers", "Sensor4Response", "INTEGER")
                End If
                If TableColumnExists("Sensor4Type", ptrDT) = False Then
                    ColumnExists("Controllers", "Sensor4Type", "INTEGER")
                End If
                If TableColumnExists("Sensor4TriggerDelay", ptrDT) = False Then
                    ColumnExists("Controllers", "Sensor4TriggerDelay", "INTEGER")
                End If
                If TableColumnExists("Sensor4ShutdownTime", ptrDT) = False Then
                    ColumnExists("Controllers", "Sensor4ShutdownTime", "INTEGER")
                End If

                Return WriteVersionToDB("1.26")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function

        '*****************************************************************************************
        '	126 Comp Release
        '*****************************************************************************************

        ''' <summary>
        ''' Version 1.24 to 1.25
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update026() As String
            ' Adds IsMasterACC to Controllers as a BIT column when missing.
            Try

                ColumnExists("Controllers", "IsMasterACC", "BIT")

                Return WriteVersionToDB("1.25")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try

        End Function
        '*****************************************************************************************
        '	125 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.23 to 1.24
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update025() As String
            ' Adds ControllerAddress to Controllers as an INTEGER column when missing.
            Try

                ColumnExists("Controllers", "ControllerAddress", "INTEGER")

                Return WriteVersionToDB("1.24")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '	124 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.22 to 1.23
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update024() As String
            ' Creates FlowMeters only when absent; later steps from Update045 on add Address,
            ' DomId, SensorLocation and Port to it.
            Dim strVersusQueryString As String
            Dim ptrCmd As IDbCommand

            Try
                If DoesTableExist("FlowMeters") = False Then
                    strVersusQueryString = "CREATE TABLE FlowMeters (ID IDENTITY, " & _
                        "LocalID INTEGER, FlowMeterName VARCHAR(100), ControllerID INTEGER, FlowMeterType INTEGER, PipeSize INTEGER, Delay INTEGER, CONSTRAINT PkKey PRIMARY KEY (ID))"
                    Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                    ptrCmd.ExecuteNonQuery()

                End If
                Return WriteVersionToDB("1.23")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '	123 Comp Release
        '*****************************************************************************************

        ''' <summary>
        ''' Version 1.21 to 1.22
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update023() As String
            ' Adds StationDelay to Programs as an INTEGER column when missing.
            Try
                ColumnExists("Programs", "StationDelay", "INTEGER")


                Return WriteVersionToDB("1.22")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '	121 Comp Release
        '*****************************************************************************************

        ''' <summary>
        ''' Version 1.20 to 1.21
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update022() As String
            ' Adds the BIT column InUse to ACCNonWaterWindows, the table Update011 creates.
            Try
                ColumnExists("ACCNonWaterWindows", "InUse", "BIT")


                Return WriteVersionToDB("1.21")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '	120 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.19 to 1.20
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update021() As String
            ' Adds SensorName as VARCHAR(100) to ACCSensors, the table Update014 creates.
            Try
                ColumnExists("ACCSensors", "SensorName", "VARCHAR(100)")

                Return WriteVersionToDB("1.20")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '	119 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.18 to 1.19
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update020() As String
            ' DecPF is FLOAT on SSGs, while Update015 adds a DecPF to Stations as INTEGER.
            Try

                ColumnExists("SSGs", "DecPF", "FLOAT")
                ColumnExists("SSGs", "Delay", "INTEGER")
                ColumnExists("SSGs", "Limit", "INTEGER")
                ColumnExists("SSGs", "MasterValve", "BIT")
                ColumnExists("SSGs", "MV2", "BIT")


                Return WriteVersionToDB("1.19")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '	118 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.17 to 1.18
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update019() As String
            ' Adds ControllerID to ACCNonWaterWindows as an INTEGER column when missing.
            Try
                ColumnExists("ACCNonWaterWindows", "ControllerID", "INTEGER")


                Return WriteVersionToDB("1.18")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        ''' <summary>
        ''' Version 1.16 to 1.17
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update018() As String
            ' Adds the PMV1 and PMV2 setting type columns to Controllers when missing.
            Try

                ColumnExists("Controllers", "PMV1SettingType", "INTEGER")
                ColumnExists("Controllers", "PMV2SettingType", "INTEGER")


                Return WriteVersionToDB("1.17")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        ' 	117 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.15 to 1.16
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update017() As String
            ' Adds WaterFlowUnits, CycleTime and SoakTime to SSGs, each only when missing.
            Try

                ColumnExists("SSGs", "WaterFlowUnits", "INTEGER")
                ColumnExists("SSGs", "CycleTime", "INTEGER")
                ColumnExists("SSGs", "SoakTime", "INTEGER")
                Return WriteVersionToDB("1.16")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '****************************************************************************************
        '	116 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.14 to 1.15
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update016() As String
            ' Creates RuntimesSSGs only when absent, with an auto-numbered RunTimeID that
            ' PopulateNextIDs later reads through GetInt.
            Dim strVersusQueryString As String
            Dim ptrCmd As IDbCommand

            Try
                If DoesTableExist("RuntimesSSGs") = False Then
                    strVersusQueryString = "CREATE TABLE RuntimesSSGs (RunTimeID IDENTITY, " & _
                        "LocalID INTEGER, ProgramID INTEGER, RunTime INTEGER, ModifiedFlag BIT, SSGID INTEGER, CONSTRAINT PkKey PRIMARY KEY (RunTimeID))"
                    Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                    ptrCmd.ExecuteNonQuery()

                End If
                Return WriteVersionToDB("1.15")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        ''' <summary>
        ''' Version 1.13 to 1.14
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update015() As String
            ' Adds DecPF to Stations as an INTEGER column when missing.
            Try
                ColumnExists("Stations", "DecPF", "INTEGER")

                Return WriteVersionToDB("1.14")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '	114 Comp Release
        '*****************************************************************************************

        ''' <summary>
        ''' Version 1.12 to 1.13
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update014() As String
            Dim strVersusQueryString As String
            Dim ptrCmd As IDbCommand

            ' As in the other steps, errors here go to the handler. The step still returns
            ' Nothing, which stops UpdateLoop.
            Try
                ' ACCSensors starts with an auto-numbered SensorID and the sensor settings; later
                ' steps add name, location, address and port columns.
                If DoesTableExist("ACCSensors") = False Then
                    strVersusQueryString = "CREATE TABLE ACCSensors (SensorID IDENTITY, " & _
                        "ControllerID INTEGER, LocalID INTEGER, SensorType INTEGER, " & _
                        "SensorResponse INTEGER, SensorTriggerDelay INTEGER, " & _
                        "SensorShutdownTime INTEGER, CONSTRAINT PkKey PRIMARY KEY (SensorID))"
                    Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                    ptrCmd.ExecuteNonQuery()

                End If
                Return WriteVersionToDB("1.13")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        ''' <summary>
        ''' Version 1.11 to 1.12
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update013() As String
            ' Adds SmartStackSSGMode to Controllers as an INTEGER column when missing.
            Try

                ColumnExists("Controllers", "SmartStackSSGMode", "INTEGER")

                Return WriteVersionToDB("1.12")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        ''' <summary>
        ''' Version 1.10 to 1.11
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update012() As String
            ' Adds SSGID to Runtimes as an INTEGER column when missing.
            Try

                ColumnExists("Runtimes", "SSGID", "INTEGER")

                Return WriteVersionToDB("1.11")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        ''' <summary>
        ''' Version 1.9 to 1.10
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update011() As String
            ' Creates ACCNonWaterWindows only when absent; its start, end and reference times use
            ' DATETIME.
            Dim strVersusQueryString As String
            Dim ptrCmd As IDbCommand

            Try
                If DoesTableExist("ACCNonWaterWindows") = False Then
                    strVersusQueryString = "CREATE TABLE ACCNonWaterWindows (ID IDENTITY, " & _
                        "ProgramID INTEGER, Notes VARCHAR(250), StartTime DATETIME, EndTime DATETIME, DailySchedule CHAR(31), ReferenceDate DATETIME, CONSTRAINT PkKey PRIMARY KEY (ID))"
                    Call ByRefToDbCommand(ptrCmd, strVersusQueryString, CommandType.Text)
                    ptrCmd.ExecuteNonQuery()


                End If
                Return WriteVersionToDB("1.10")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '	110 Comp Release
        '*****************************************************************************************

        ''' <summary>
        ''' Version 1.8 to 1.9
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update010() As String
            ' Adds Name to Programs as VARCHAR(50) when missing.
            Try

                ColumnExists("Programs", "Name", "VARCHAR(50)")

                Return WriteVersionToDB("1.9")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '	109 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.7 to 1.8
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update09() As String
            ' No schema change; only the version is recorded.
            Try


                Return WriteVersionToDB("1.8")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '	108 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.6 to 1.7
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update08() As String
            ' Adds SSGName to SSGs as VARCHAR(50) when missing.
            Try

                ColumnExists("SSGs", "SSGName", "VARCHAR(50)")

                Return WriteVersionToDB("1.7")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '	107 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.5 to 1.6
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update07() As String
            ' Adds SeasonAdjustMode to Programs as an INTEGER column when missing.
            Try

                ColumnExists("Programs", "SeasonAdjustMode", "INTEGER")

                Return WriteVersionToDB("1.6")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '	106 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.4 to 1.5
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update06() As String
            ' Adds MV2 to Stations as a BIT column when missing.
            Try

                ColumnExists("Stations", "MV2", "BIT")

                Return WriteVersionToDB("1.5")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

#Region " OldUpdates "

        '*****************************************************************************************
        '	105 Comp Release
        '*****************************************************************************************
        ''' <summary>
        ''' Version 1.3 to 1.4
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Update05() As String
            ' Adds StartMode to Programs as an INTEGER column when missing.
            Try

                ColumnExists("Programs", "StartMode", "INTEGER")

                Return WriteVersionToDB("1.4")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '
        '*****************************************************************************************
        Private Function Update04() As String
            ' Reached from "1.2"; adds MaxRunningPrograms to Controllers when missing and records
            ' 1.3.
            Try
                ColumnExists("Controllers", "MaxRunningPrograms", "INTEGER")

                Return WriteVersionToDB("1.3")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
        '*****************************************************************************************
        '*****************************************************************************************
        Private Function Update03() As String

            ' Reached from "1.1"; creates five tables, each only when absent, adds columns to
            ' Controllers, Programs, Stations and Locations, and records 1.2.
            Dim ptrcmd As System.Data.IDbCommand
            Try
                '1

                If Not (DoesTableExist("CustomManuals")) Then
                    Dim strCreateStatement As String = "CREATE TABLE CustomManuals (CustomManualID IDENTITY, LocalID INTEGER, Name CHAR(150), ControllerID INTEGER, UseStationCycleAndSoak BIT, CONSTRAINT PkKey PRIMARY KEY (CustomManualID))"
                    Call ByRefToDbCommand(ptrcmd, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrcmd, False)

                End If

                If Not (DoesTableExist("CustomManualEvents")) Then
                    Dim strCreateStatement As String = "Create Table CustomManualEvents (EventID IDENTITY, LocalID INTEGER, CustomManualID INTEGER, StationID INTEGER, SSGID INTEGER, Runtime INTEGER, CONSTRAINT PkKey PRIMARY KEY (EventID))"
                    Call ByRefToDbCommand(ptrcmd, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrcmd, False)

                End If

                If Not (DoesTableExist("SSGs")) Then
                    ' SSGs starts with only its keys and FLOW; name, timing and valve columns come
                    ' from later steps beginning with Update08.
                    Dim strCreateStatement As String = "Create Table SSGs (SSGID IDENTITY, LocalID INTEGER, ControllerID INTEGER, FLOW SINGLE, CONSTRAINT PkKey PRIMARY KEY (SSGID))"
                    Call ByRefToDbCommand(ptrcmd, strCreateStatement, CommandType.Text)

                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrcmd, False)

                End If

                If Not (DoesTableExist("SSGMembers")) Then
                    Dim strCreateStatement As String = "Create Table SSGMembers (SSGMemberID IDENTITY, SSGID INTEGER, StationID INTEGER, ControllerID INTEGER, CONSTRAINT PkKey PRIMARY KEY (SSGMemberID))"
                    Call ByRefToDbCommand(ptrcmd, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrcmd, False)

                End If

                If Not (DoesTableExist("ACCSensorResponses")) Then
                    Dim strCreateStatement As String = "Create Table ACCSensorResponses (ACCSensorResponseID IDENTITY, LocalID INTEGER, ControllerID INTEGER, SensorInput INTEGER, ProgramNumber INTEGER, SiteResponse INTEGER, ControllerResponseMode INTEGER, ProgramResponse INTEGER, CONSTRAINT PkKey PRIMARY KEY (ACCSensorResponseID))"
                    Call ByRefToDbCommand(ptrcmd, strCreateStatement, CommandType.Text)
                    m_dbHelper.DBExecuteSQL(m_dbConnection, ptrcmd, False)

                End If
                '2
                ColumnExists("Controllers", "ACCMode", "INTEGER")

                '3
                ColumnExists("Programs", "SeasonAdjust", "INTEGER")
                '4
                ColumnExists("Stations", "Delay", "INTEGER")
                ColumnExists("Stations", "Limit", "INTEGER")

                '5
                ColumnExists("Locations", "SiteType", "INTEGER")

                ' Disposes only the command from the last ByRefToDbCommand call; passing Nothing
                ' for the adapter skips that half of the helper.
                ByRefToDbComDispose(ptrcmd, Nothing)
                Return WriteVersionToDB("1.2")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '*****************************************************************************************
        Private Function Update01() As String
            ' Reached from "0", "1" or "1.0", including the "0" that WriteVersionToDB seeds for a
            ' database with no version row; adds LocationID to alarms and records 1.1.
            Try

                ColumnExists("alarms", "LocationID", "INTEGER")



                Return WriteVersionToDB("1.1")
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Fills dt through the adapter's own Fill, choosing OleDb or SqlClient by the adapter's
        ''' runtime type. Any other adapter type fails the cast, and with no catch here the
        ''' exception reaches the caller's handler.
        ''' </summary>
        Private Function ByRefToDbDA(ByVal da As IDataAdapter, ByRef dt As DataTable)
            If TypeOf da Is System.Data.OleDb.OleDbDataAdapter Then
                DirectCast(da, System.Data.OleDb.OleDbDataAdapter).Fill(dt)
            Else
                CType(da, System.Data.SqlClient.SqlDataAdapter).Fill(dt)
            End If
        End Function

        ''' <summary>
        ''' Disposes whichever of the command and adapter are set; either may be Nothing. A failure
        ''' goes to the handler instead of the caller.
        ''' </summary>
        Private Sub ByRefToDbComDispose(ByRef cm As IDbCommand, ByRef da As IDataAdapter)
            Try
                If cm IsNot Nothing Then
                    cm.Dispose()
                End If
                If da IsNot Nothing Then
                    If TypeOf da Is System.Data.OleDb.OleDbDataAdapter Then
                        DirectCast(da, System.Data.OleDb.OleDbDataAdapter).Dispose()
                    Else
                        CType(da, System.Data.SqlClient.SqlDataAdapter).Dispose()
                    End If
                End If
            Catch ex As Exception
                Call m_exceptionHandler.HandleException(ex, True)
            End Try

        End Sub


        ''' <summary>
        ''' Installs cm as the adapter's UpdateCommand and calls Update, which runs cm once for each
        ''' row of dt marked Modified and not at all for unchanged rows; in WriteVersionToDB one row
        ''' is modified, so the UPDATE runs once.
        ''' </summary>
        Private Sub ByRefToDbDA(ByRef da As IDataAdapter, ByRef dt As DataTable, ByVal cm As IDbCommand)
            If TypeOf da Is System.Data.OleDb.OleDbDataAdapter Then
                DirectCast(da, System.Data.OleDb.OleDbDataAdapter).UpdateCommand = cm
                DirectCast(da, System.Data.OleDb.OleDbDataAdapter).Update(dt)
            Else
                CType(da, System.Data.SqlClient.SqlDataAdapter).UpdateCommand = cm
                CType(da, System.Data.SqlClient.SqlDataAdapter).Update(dt)
            End If
        End Sub

        ''' <summary>
        ''' Wraps cm in an adapter of the connection's provider; cm must be that provider's command,
        ''' as one from ByRefToDbCommand on this connection is, or the cast throws.
        ''' </summary>
        Private Function ByRefToDbDataAdapter(ByVal cm As IDbCommand, ByRef da As IDataAdapter)
            If TypeOf m_dbConnection Is System.Data.OleDb.OleDbConnection Then
                da = New System.Data.OleDb.OleDbDataAdapter(CType(cm, System.Data.OleDb.OleDbCommand))
            Else
                da = New System.Data.SqlClient.SqlDataAdapter(CType(cm, System.Data.SqlClient.SqlCommand))
            End If
        End Function

        ''' <summary>
        ''' Returns its command through ByRef: an OleDbCommand or SqlCommand bound to
        ''' m_dbConnection, picked by the connection's type. For any other connection type dbCmd
        ''' keeps whatever it held, which for a fresh local is Nothing.
        ''' </summary>
        Private Function ByRefToDbCommand(ByRef dbCmd As IDbCommand, ByVal strSQL As String, ByVal cmdType As CommandType)
            If TypeOf m_dbConnection Is System.Data.OleDb.OleDbConnection Then
                dbCmd = New System.Data.OleDb.OleDbCommand(strSQL, CType(m_dbConnection, System.Data.OleDb.OleDbConnection))
            ElseIf TypeOf m_dbConnection Is System.Data.SqlClient.SqlConnection Then
                dbCmd = New System.Data.SqlClient.SqlCommand(strSQL, CType(m_dbConnection, System.Data.SqlClient.SqlConnection))
            End If
        End Function

        ''' <summary>
        ''' Compares each column name of dt with fieldName using VB's = on strings and returns True
        ''' at the first match, False when none matches. Only the column list is used, so a filled
        ''' table with no rows still answers correctly.
        ''' </summary>
        Public Function TableColumnExists(ByVal fieldName As String, ByVal dt As DataTable) As Boolean
            Dim col As DataColumn
            Dim strCompare As String
            '********************************************
            '   Test to see if column already exists
            '   inside of table
            '*****************************************
            Try

                strCompare = fieldName
                For Each col In dt.Columns
                    If col.ColumnName = strCompare Then
                        Return True
                    End If
                Next

            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function

        '*****************************************************************************************
        '   155 Comp Release
        '*****************************************************************************************
        Public Function Update0155() As String
            ' Reached from "1.54"; records CURRENT_VERSION with no schema change. Because it
            ' writes the constant, raising CURRENT_VERSION alone would take a "1.54" database
            ' straight to the new value, whereas every earlier step writes its own literal
            ' version.
            Try

                Return WriteVersionToDB(CURRENT_VERSION)
            Catch exThrown As Exception
                Call m_exceptionHandler.HandleException(exThrown, True)
            End Try
        End Function
    End Class

End Namespace
