' Runs commands on an IDbConnection and records the outcome in LastError. Each method opens the
' connection only when it is Closed and leaves it open afterwards. Table reads use an OleDb data
' adapter when the connection is an OleDbConnection; otherwise they load a DataTable from the
' command's reader. DBExecuteSQL routes queries that return rows through the two-argument
' DBGetDataTable, then checks LastError to decide whether to return the table.
Imports L337Toolkit

Namespace IMMSDataAccess
Public Class ZombieIsland
	''' <summary>
	''' Holds the exception from the most recent failing call; successful calls set it back to
	''' Nothing, so callers should read it right after a call.
	''' </summary>
	Private mLastError As Exception

	Public Property LastError() As Exception
		Get
			Return mLastError
		End Get
		Set(ByVal Value As Exception)
			mLastError = Value
		End Set
	End Property


	Public Function DBDmlSp(ByRef conn As IDbConnection, ByRef Cmd As IDbCommand, _
ByVal strSQL As String) As Boolean

		Dim ueh As New UnexpectedExceptionHandler("DBDmlSp")
		Try
			' open database
			If conn.State = ConnectionState.Closed Then
				conn.Open()
			End If
			Cmd.CommandText = strSQL
			' The text is run as a stored procedure name, not as a SQL statement.
			Cmd.CommandType = CommandType.StoredProcedure
			Cmd.ExecuteNonQuery()
			LastError = Nothing
			Return True
		Catch ex As Exception
			ueh.HandleException(ex, True)
			LastError = ex
			Return False
		Finally

		End Try

	End Function

	Public Function DBGetDataTable(ByRef conn As IDbConnection, ByRef cmd As IDbCommand, ByRef oleDA As System.Data.OleDb.OleDbDataAdapter) As DataTable
		Dim ueh As New UnexpectedExceptionHandler("DoomIsland_db.DBGetDataTable")
		Try
			' open database
			If conn.State = ConnectionState.Closed Then
				conn.Open()
			End If
			cmd.Connection = conn

			' With no adapter supplied, an empty DataTable comes back and the command is never
			' run.
			If oleDA Is Nothing Then
				Return New DataTable
			Else
				Dim dt As DataTable
				If TypeOf conn Is System.Data.OleDb.OleDbConnection Then
					dt = New DataTable
					oleDA.SelectCommand = cmd
					' AddWithKey makes Fill also copy primary key information into the table's
					' schema.
					oleDA.MissingSchemaAction = MissingSchemaAction.AddWithKey
					oleDA.Fill(dt)
					LastError = Nothing
					Return dt
				Else
					Dim dt2 As New DataTable
					Using rdr As IDataReader = cmd.ExecuteReader()
						dt2.Load(rdr)
					End Using
					LastError = Nothing
					Return dt2
				End If
			End If

		Catch ex As Exception
			LastError = ex
			ueh.HandleException(ex, True)
		End Try
	End Function

	Public Function DBGetDataTable(ByRef conn As IDbConnection, ByRef cmd As IDbCommand) As DataTable
		Dim ueh As New UnexpectedExceptionHandler("DoomIsland_db.DBGetDataTable")
		Dim oleDA As Object
		Try
			' open database
			If conn.State = ConnectionState.Closed Then
				conn.Open()
			End If
			cmd.Connection = conn
			If TypeOf conn Is System.Data.OleDb.OleDbConnection Then
				Dim dt As New DataTable
				oleDA = New System.Data.OleDb.OleDbDataAdapter(cmd)
				oleDA.Fill(dt)
				oleDA = Nothing
				LastError = Nothing
				Return dt
			Else
				Dim dt2 As New DataTable
				Using rdr As IDataReader = cmd.ExecuteReader()
					dt2.Load(rdr)
				End Using
				LastError = Nothing
				Return dt2
			End If
		Catch ex As Exception
			LastError = ex
			ueh.HandleException(ex, True)
		End Try

	End Function

	Public Function DBExecuteSQL(ByRef conn As IDbConnection, ByRef cmd As IDbCommand, Optional ByVal HasReturn As Boolean = False) As DataTable
		Try
			If HasReturn Then
				Dim dt As DataTable = DBGetDataTable(conn, cmd)
				' DBGetDataTable has just set LastError, so Nothing here means the fetch
				' succeeded.
				If LastError Is Nothing Then
					Return dt
				Else
					Return Nothing
				End If
			Else
				' open database
				If conn.State = ConnectionState.Closed Then
					conn.Open()
				End If
				cmd.Connection = conn
				cmd.ExecuteNonQuery()
			End If
		Catch ex As Exception
			LastError = ex
			' Unlike the other methods, this one records exceptions and rethrows them instead of
			' passing them to a handler.
			Throw ex
		End Try
	End Function

End Class
End Namespace
