Imports System.Data
Imports System.Data.OleDb
Imports L337Toolkit

Namespace IMMSSQLDBAccess
''' <summary>
''' LastError is shared by every call on this instance, so read it straight after the call it
''' belongs to.
''' </summary>
Public Class ZombieIslandSQL

    Property LastError() As Exception
        Get
            Return Me._LastError
        End Get
        Set(ByVal Value As Exception)
            Me._LastError = Value
        End Set
    End Property
    Private _LastError As Exception
    ''' <summary>
    ''' Excuting a DML and stored procudure.
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <param name="Cmd"></param>
    ''' <param name="strSQL"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DBDmlSp(ByVal conn As IDbConnection, ByRef Cmd As IDbCommand, ByVal strSQL As String) As Boolean

        ' The connection is opened if it is Closed but never closed here; the caller owns it.
        ' Cmd.Connection is not assigned, so the caller must set it.
        Dim Handler As New UnexpectedExceptionHandler("DBDmlSp")
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            Cmd.CommandText = strSQL
            ' Because the type is StoredProcedure, strSQL must be a procedure name, not a DML
            ' statement.
            Cmd.CommandType = CommandType.StoredProcedure
            Cmd.ExecuteNonQuery()
            Me.LastError = Nothing 'resetting the property
            Return True
        Catch ex As Exception
            Handler.HandleException(ex, True)
            Me.LastError = ex 'remember the error info
            ' Failures return False instead of throwing; the exception is kept in LastError.
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Excuting query SQL and send back a datatable.
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <param name="cmd"></param>
    ''' <param name="da"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DBGetDataTable(ByVal conn As IDbConnection, ByRef cmd As IDbCommand, ByRef da As IDbDataAdapter) As DataTable

        Dim dt As DataTable
        Dim ds As DataSet
        Dim Handler As New UnexpectedExceptionHandler("DoomIsland_db.DBGetDataTable")
        Try
            Me.LastError = Nothing 'resetting the property
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            cmd.Connection = conn
            ' Even with no adapter, the connection is opened and attached to cmd before the empty
            ' table comes back.
            If da Is Nothing Then
                Dim datatable1 As DataTable = New DataTable
                Return datatable1
            Else
                dt = New DataTable
                ds = New DataSet
                ds.Tables.Add(dt)
                da.SelectCommand = cmd
                ' AddWithKey also loads primary-key information into the table schema.
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da.Fill(ds)
                Return ds.Tables(0)
            End If

        Catch ex As Exception
            ' On failure the function falls through and returns Nothing. LastError is cleared
            ' at the start of each call.
            Me.LastError = ex
            Handler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Excuting query SQL and send back a datatable.
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DBGetDataTable(ByVal conn As IDbConnection, ByRef cmd As IDbCommand) As DataTable

        Dim dt As DataTable
        Dim ds As DataSet
        Dim sqldata As SqlClient.SqlDataAdapter
        Dim da As Object
        Dim Handler As New UnexpectedExceptionHandler("DoomIsland_db.DBGetDataTable")
        Try
            Me.LastError = Nothing 'resetting the property
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            cmd.Connection = conn
            ' Only OleDb and SqlClient connections are handled. Any other type returns Nothing
            ' with LastError left Nothing.
            If TypeOf conn Is OleDbConnection Then
                dt = New DataTable
                da = New OleDbDataAdapter(cmd)
                da.Fill(dt)
                da = Nothing
                Return dt
            ElseIf TypeOf conn Is SqlClient.SqlConnection Then
                dt = New DataTable
                sqldata = New SqlClient.SqlDataAdapter(cmd)
                ds = New DataSet
                ds.Tables.Add(dt)
                sqldata.Fill(ds)
                sqldata = Nothing
                Return ds.Tables(0)
            Else
                Me.LastError = Nothing
            End If
        Catch ex As Exception
            Me.LastError = ex
            Handler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Handing DB executiing function from a datamanager.
    ''' </summary>
    ''' <param name="conn"></param>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DBExecuteSQL(ByVal conn As IDbConnection, ByRef cmd As IDbCommand, Optional ByVal HasReturn As Boolean = False) As DataTable
        Dim dt As DataTable
        Try
            ' On this path errors do not throw. They come back as Nothing with LastError set.
            If HasReturn Then

                dt = DBGetDataTable(conn, cmd)
                If Me.LastError Is Nothing Then
                    Return dt
                Else
                    Return Nothing
                End If
            Else
                If conn.State = ConnectionState.Closed Then
                    conn.Open()
                End If

                cmd.Connection = conn
                ' Without HasReturn, the function returns Nothing after running the command, and
                ' errors are rethrown.
                cmd.ExecuteNonQuery()

            End If
        Catch ex As Exception
            Me.LastError = ex

            Throw ex
        End Try
    End Function

End Class
End Namespace
