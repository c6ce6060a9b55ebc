' Opens a Jet database file through one shared OleDbConnection to load or save an IMMSSystem.
' LoadSystem clears the shared database version and runs DBMagic's UpdateLoop from the version
' stored in the file. It then passes the connection to ExploreSystemTable along with the caller's
' system object, and finally registers the connection string with the application features
' manager. SaveSystem opens the same connection on an existing file and hands it to SystemSaver.
' Both methods close the connection before returning, so the next call can assign a new connection
' string.
Imports System.Data.OleDb
Imports System.Data
Imports System.IO

Namespace IMMSDataAccess

    Public Class IMMSAccessDatabaseConnector
        Implements IIMMSDataAccess
        Private ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSAccessDatabaseConnector")

        Private _sys As IMSCore.CoreFramework.IMMSSystem
        ''' <summary>
        ''' Declared WithEvents so the RowUpdated handler below is attached to whatever adapter is
        ''' assigned here.
        ''' </summary>
        Private WithEvents _da As OleDb.OleDbDataAdapter
        ''' <summary>
        ''' Shared by both methods; an OleDbConnection rejects a new ConnectionString while open,
        ''' which is why each method closes it before leaving.
        ''' </summary>
        Private _conn As New OleDb.OleDbConnection
        Private _ha As New HauntedHouse

        ''' <summary>
        ''' If Open fails, the function exits with the default False and the version left empty;
        ''' otherwise the result is True, unless a later exception closes the connection, is handled
        ''' and gives False.
        ''' </summary>
        Public Function LoadSystem(ByRef priam As IMSCore.CoreFramework.IMMSSystem, ByVal filename As String) As Boolean Implements IIMMSDataAccess.LoadSystem

            Try
                'Reset _currentDBVersion
                IMSCore.IMMSTools._currentDBVersion = ""
                Dim success As Boolean = True
                Dim ConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;" & _
                        "Data Source=" & filename & _
                        ";Mode=Share Deny None;Jet OLEDB:Engine Type=5;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Create System Database=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:SFP=False"

                _conn.ConnectionString = ConnectionString
                Try
                    _conn.Open()
                Catch ex As Exception
                    success = False
                    Exit Function
                End Try

                Dim d As New DBMagic(filename, _conn)
                ' A file with no stored version yields Nothing, which becomes "0" both in
                ' IMMSTools._currentDBVersion and as UpdateLoop's starting version.
                Dim userDBVersion As String = d.GetCurrentVersionInDB
                If userDBVersion Is Nothing Then
                    userDBVersion = "0"
                End If
                IMSCore.IMMSTools._currentDBVersion = userDBVersion
                'Checkout the update situation
                Dim updated As Boolean = d.UpdateLoop(userDBVersion)
                'End update database
                _ha.ExploreSystemTable(_conn, priam, d)
                _sys = priam

                Try
                    If _conn.State = ConnectionState.Open Then
                        _conn.Close()
                    End If
                Catch ex As Exception
                End Try
                ' Registered only after the connection is closed, with the same string that opened
                ' it.
                GenericCommManager.mdlApplicationFeatures.ApplicationFeaturesManager.InitConnectionString(_conn, ConnectionString)
                Return success
            Catch ex As Exception
                If _conn.State = ConnectionState.Open Then
                    _conn.Close()
                End If
                ueh.HandleException(ex, True)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' A missing system object or file leaves before anything is opened and returns False.
        ''' Otherwise the result is SaveDB's, and an exception closes the connection and falls
        ''' through to False.
        ''' </summary>
        Function SaveSystem(ByRef sys As IMSCore.CoreFramework.IMMSSystem, ByVal fileName As String) As Boolean Implements IIMMSDataAccess.SaveSystem

            Try
                If sys Is Nothing OrElse File.Exists(fileName) = False Then
                    Exit Function
                End If
                Dim fnd As Boolean = False
                Dim ConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;" & _
                        "Data Source=" & fileName & _
                        ";Mode=Share Deny None;Jet OLEDB:Engine Type=5;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Global Bulk Transactions=1;Jet OLEDB:Create System Database=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:SFP=False"

                _conn.ConnectionString = ConnectionString
                _conn.Open()
                Dim success As Boolean
                Dim s As New SystemSaver(sys, _conn)
                success = s.SaveDB

                If success = False Then
                    fnd = False
                Else
                    fnd = True
                End If
                _conn.Close()
                s = Nothing
                If fnd Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                If _conn.State = ConnectionState.Open Then
                    _conn.Close()
                End If
                ueh.HandleException(ex, True)
            End Try

            Return False
        End Function

        Private Sub _da_RowUpdated(ByVal sender As Object, ByVal e As System.Data.OleDb.OleDbRowUpdatedEventArgs) Handles _da.RowUpdated
            Try
            Catch ex As Exception
            End Try
        End Sub

    End Class
End Namespace
