' Stands in for SQL Server Management Objects (SMO), Microsoft.SqlServer.Management.Common:
' the connection to a server, carrying T-SQL over System.Data.SqlClient.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace Microsoft.SqlServer.Management.Common

    Public Class ConnectionFailureException
        Inherits Exception
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class ServerConnection
        Private ReadOnly _connStr As String

        ' A server name ("host\instance" or "host,port"), or a whole connection string. Windows
        ' authentication cannot be had under Mono, so a server name logs in as sa, as the program's own
        ' connection strings do (ApplicationFeaturesManager.ConvertConnString).
        Public Sub New(ByVal serverInstance As String)
            If InStr(serverInstance, "=") > 0 Then
                _connStr = serverInstance
            Else
                _connStr = "Data Source=" & serverInstance & ";User ID=sa;Initial Catalog=master"
            End If
        End Sub

        Private Function Open(ByVal dbName As String) As SqlConnection
            Dim b As New SqlConnectionStringBuilder(_connStr)
            b.InitialCatalog = dbName
            b.Pooling = False
            Dim cn As New SqlConnection(b.ConnectionString)
            Try
                cn.Open()
            Catch ex As SqlException
                Throw New ConnectionFailureException("Failed to connect to server " & b.DataSource & ".", ex)
            End Try
            Return cn
        End Function

        ' Runs a script batch by batch, split at GO lines, as SMO does.
        Public Sub ExecuteNonQuery(ByVal dbName As String, ByVal sql As String, ByVal ParamArray prms() As SqlParameter)
            Using cn As SqlConnection = Open(dbName)
                For Each batch As String In Regex.Split(sql, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    If batch.Trim.Length = 0 Then Continue For
                    Using cmd As New SqlCommand(batch, cn)
                        cmd.CommandTimeout = 0
                        cmd.Parameters.AddRange(prms)
                        cmd.ExecuteNonQuery()
                        cmd.Parameters.Clear()
                    End Using
                Next
            End Using
        End Sub

        Public Function ExecuteTable(ByVal dbName As String, ByVal sql As String, ByVal ParamArray prms() As SqlParameter) As DataTable
            Using cn As SqlConnection = Open(dbName)
                Using cmd As New SqlCommand(sql, cn)
                    cmd.Parameters.AddRange(prms)
                    Dim dt As New DataTable
                    Using rd As SqlDataReader = cmd.ExecuteReader()
                        dt.Load(rd)
                    End Using
                    cmd.Parameters.Clear()
                    Return dt
                End Using
            End Using
        End Function
    End Class

End Namespace
