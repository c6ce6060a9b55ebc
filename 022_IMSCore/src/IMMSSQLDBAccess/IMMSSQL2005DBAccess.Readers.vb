Imports System.Data.SqlClient
Imports DraraRen

Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess

        ''' <summary>
        ''' Reads one column of the current reader row. With blnCheckNull a NULL or an empty value
        ''' gives objDefault; without it the stored value comes back as it is.
        ''' </summary>
        Public Shared Function GetReaderItem(ByVal rdr As IDataRecord, ByVal strField As String, Optional ByVal blnCheckNull As Boolean = True, Optional ByVal objDefault As Object = Nothing) As Object
            Dim value As Object = rdr.Item(strField)
            If blnCheckNull AndAlso (IsDBNull(value) OrElse value.ToString = "") Then
                Return objDefault
            End If
            Return value
        End Function

        Public Shared Function IsDBN(ByVal value As Object) As Boolean
            Return IsDBNull(value)
        End Function

        ''' <summary>
        ''' True when the reader has the column and the current row holds a value in it.
        ''' </summary>
        Public Shared Function FieldHasValue(ByVal rdr As SqlDataReader, ByVal strField As String) As Boolean
            For i As Integer = 0 To rdr.FieldCount - 1
                If String.Compare(rdr.GetName(i), strField, True) = 0 Then
                    Return Not rdr.IsDBNull(i)
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Writes the rows of a HistoricalEvents table, one INSERT a row with the columns the row
        ''' fills (the identity column stays to the server).
        ''' </summary>
        Private Shared Sub InsertHistoricalEvents(ByVal dt As DataTable, ByVal conn As SqlConnection)
            If conn.State = ConnectionState.Closed Then conn.Open()
            For Each row As DataRow In dt.Rows
                Dim cols As New List(Of String)
                Dim vals As New List(Of String)
                Using cmd As New SqlCommand()
                    cmd.Connection = conn
                    cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                    For Each col As DataColumn In dt.Columns
                        If Not IsDBNull(row(col)) Then
                            cols.Add("[" & col.ColumnName & "]")
                            vals.Add("@p" & cmd.Parameters.Count)
                            cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, row(col))
                        End If
                    Next
                    cmd.CommandText = "INSERT INTO [HistoricalEvents] (" & String.Join(",", cols) & ") VALUES (" & String.Join(",", vals) & ")"
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

    End Class

    ''' <summary>
    ''' The base the SQL Server access class stands on.
    ''' </summary>
    Public Class IMMSIDBAccess
    End Class
End Namespace
