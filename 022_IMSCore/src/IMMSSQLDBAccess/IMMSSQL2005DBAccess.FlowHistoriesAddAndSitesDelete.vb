' Saves controller flow totals to SQL Server through stored procedures, and deletes system, site,
' controller and program records. The three history writers each open a fresh connection from
' ApplicationFeaturesManager.CurrentConnectionString and build a new parameter set for each row.
' The program level writes one row. The SSG and station levels write one row per flow entry whose
' period values add up to more than zero. AddACCFlowPoints first deletes a controller's detail
' points for one report date and then inserts the new ones, stopping at 1441. The delete methods
' open the supplied IDbConnection if it is closed, cast it to SqlConnection, and run one ID-keyed
' procedure; like the writers, they report failures through UnexpectedExceptionHandler and yield
' False.
Imports System.Data.SqlClient
Imports L337Toolkit
Imports IMSCore.CoreFramework
Imports DraraRen
Imports ControllerEmulation.SharedLib
Imports AccServerCore.AccCoreFramework
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures

Namespace IMMSSQLDBAccess
    Partial Public Class IMMSSQL2005DBAccess

#Region "ACC/SCIII Flow Table Methods"

#Region "ACC Flow History Methods"

        ''' <summary>
        ''' Sends the program's FlowSummary to spInsert_ACCProgramFlowHistories as one row. CType
        ''' throws if prog.Controller is not an ACCController or prog is not an ACCProgram; that
        ''' exception is caught and the method returns False.
        ''' </summary>
        Public Shared Function AddACCProgramLevelFlowHistories(ByVal conn As SqlConnection, ByRef prog As ProgramBase) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("AddACCProgramLevelFlowHistories")
            Try
                Dim szConnectionString As String = ApplicationFeaturesManager.CurrentConnectionString
                Dim myConn As New SqlConnection(szConnectionString)
                Try
                    myConn.Open()
                    Dim cmd As New SqlCommand()
                    Try
                        cmd.Connection = myConn

                        Dim acc As ACCController = CType(prog.Controller, ACCController)
                        If acc IsNot Nothing Then
                            ' If the controller or FlowSummary is Nothing, no parameters are added
                            ' here, but the procedure below still runs.
                            Dim fs As FlowSummary = CType(prog, ACCProgram).FlowSummary
                            If Not fs Is Nothing Then
                                Try
                                    With cmd.Parameters
                                        .Add(New SqlParameter("@CommDate", fs.CommDate))
                                        .Add(New SqlParameter("@CommTime", fs.CommTime))
                                        .Add(New SqlParameter("@ProgramID", prog.ProgramID))
                                        ' Val turns each period value into a Double. For text it
                                        ' takes the leading numeric part, so "12.5" gives 12.5 and
                                        ' text with no leading number gives 0.
                                        .Add(New SqlParameter("@TodayFlow", Val(fs.Today)))
                                        .Add(New SqlParameter("@YesterdayFlow", Val(fs.YesterDay)))
                                        .Add(New SqlParameter("@ThisWeekFlow", Val(fs.ThisWeek)))
                                        .Add(New SqlParameter("@LastWeekFlow", Val(fs.LastWeek)))
                                        .Add(New SqlParameter("@ThisMonthFlow", Val(fs.ThisMonth)))
                                        .Add(New SqlParameter("@LastMonthFlow", Val(fs.LastMonth)))
                                        .Add(New SqlParameter("@ThisYearFlow", Val(fs.ThisYear)))
                                        .Add(New SqlParameter("@LastYearFlow", Val(fs.LastYear)))
                                    End With
                                Catch ex As Exception
                                    ' A failure while building the parameter set is reported and
                                    ' ends the call before the insert runs. The Finally below
                                    ' still disposes the command.
                                    ueh.HandleException(ex, True)
                                    Return False
                                End Try
                            End If
                        End If

                        cmd.CommandText = "spInsert_ACCProgramFlowHistories"
                        cmd.CommandType = CommandType.StoredProcedure
                        cmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                        ' The same command object is used for this single insert, so its text,
                        ' type and timeout are set only once.
                        cmd.ExecuteNonQuery()
                        Return True
                    Finally
                        ' Runs on every exit from the inner block, including the early Return
                        ' False, so the command is always released.
                        If cmd IsNot Nothing Then
                            cmd.Dispose()
                        End If
                    End Try
                Catch ex2 As Exception
                    ' Catches errors from Open and ExecuteNonQuery. The outer Catch handles
                    ' failures from the connection-string lookup and the SqlConnection
                    ' constructor.
                    ueh.HandleException(ex2, True)
                    Return False
                Finally
                    If myConn IsNot Nothing Then
                        myConn.Dispose()
                    End If
                End Try
            Catch ex As Exception
                ueh.HandleException(ex, True)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes one SSG-level row for each entry in SSGLevelFlowTotals.Flow. Entries are numbered
        ''' from 1 by position, and entry i is matched to SSGList(i - 1) to find its ID. All rows
        ''' share the CommDate and CommTime of the totals structure.
        ''' </summary>
        Public Shared Function AddACCSSGLevelFlowHistories(ByVal conn As SqlConnection, ByRef ctl As ControllerBase) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")
            Try
                Dim szConnectionString As String = ApplicationFeaturesManager.CurrentConnectionString
                Using myConn As New SqlConnection(szConnectionString)
                    Try
                        myConn.Open()
                        Using SqlCmd As New SqlCommand()
                            SqlCmd.Connection = myConn

                            Dim acc As ACCController = CType(ctl, ACCController)
                            If Not acc Is Nothing Then
                                ' The totals are read once before the loop, so every row uses the
                                ' same CommDate and CommTime.
                                Dim f As structFlowTotals = acc.SSGLevelFlowTotals


                                'store flows for each SSG
                                Dim i As Integer = 1 'entry
                                Try
                                    ' A missing Flow array means there is nothing to save. The
                                    ' call returns True without writing any row.
                                    If f.Flow Is Nothing Then
                                        'new code to prevent goofy flows from being saved
                                        Return True
                                    End If
                                Catch ex As Exception
                                    ' Any exception while checking Flow is also treated as having
                                    ' nothing to save, so the result is True.
                                    Return True
                                End Try

                                ' Each structFlowDetail becomes at most one insert. The loop keeps
                                ' the command and connection open across all rows.
                                For Each fs As structFlowDetail In f.Flow

                                    'start a new entry in each case
                                    SqlCmd.Parameters.Clear()

                                    ' The sum uses the raw fields before Val. For example,
                                    ' Today=0, Yesterday=3 and all other periods 0 gives 3, so the
                                    ' row is written. An entry with every period 0 is skipped.
                                    With SqlCmd.Parameters
                                        'only add a new entry if at least one flow entry has a flow value
                                        If (fs.Today + fs.Yesterday + fs.ThisWeek + fs.LastWeek + fs.ThisMonth + fs.LastMonth + fs.ThisYear + fs.LastYear) > 0 Then
                                            .Add(New SqlParameter("@CommDate", f.CommDate))
                                            .Add(New SqlParameter("@CommTime", f.CommTime))

                                            'get the appropriate SSGID
                                            Dim ssgItem As SSG = CType(ctl, ACCController).SSGList(i - 1)
                                            ' SSGList is zero-based but i starts at 1, so the
                                            ' third flow entry (i=3) reads SSGList(2). A Nothing
                                            ' entry is stored with SSGID -1.
                                            Dim ssgID As Integer
                                            If ssgItem IsNot Nothing Then
                                                ssgID = ssgItem.SSGID
                                            Else
                                                ssgID = -1
                                            End If

                                            .Add(New SqlParameter("@ControllerID", ctl.ControllerID))
                                            .Add(New SqlParameter("@SSGID", ssgID))
                                            ' @SSGNumber is the entry's 1-based position in Flow.
                                            ' It is sent even when the SSG could not be resolved
                                            ' and ssgID is -1.
                                            .Add(New SqlParameter("@SSGNumber", i))
                                            .Add(New SqlParameter("@TodayFlow", Val(fs.Today)))
                                            .Add(New SqlParameter("@YesterdayFlow", Val(fs.Yesterday)))
                                            .Add(New SqlParameter("@ThisWeekFlow", Val(fs.ThisWeek)))
                                            .Add(New SqlParameter("@LastWeekFlow", Val(fs.LastWeek)))
                                            .Add(New SqlParameter("@ThisMonthFlow", Val(fs.ThisMonth)))
                                            .Add(New SqlParameter("@LastMonthFlow", Val(fs.LastMonth)))
                                            .Add(New SqlParameter("@ThisYearFlow", Val(fs.ThisYear)))
                                            .Add(New SqlParameter("@LastYearFlow", Val(fs.LastYear)))

                                            ' The command text, type and timeout are set again on
                                            ' each pass. Parameters.Clear at the top of the loop
                                            ' stops one row's values from carrying into the next.
                                            SqlCmd.CommandText = "spInsert_ACCSSGLevelFlowHistories"
                                            SqlCmd.CommandType = CommandType.StoredProcedure
                                            SqlCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                                            SqlCmd.ExecuteNonQuery()
                                        End If
                                    End With

                                    ' i advances for every entry, whether written or skipped, so
                                    ' SSG numbers always match positions in Flow.
                                    i += 1

                                Next
                            End If
                            ' Also reached when ctl is Nothing, because CType then gives Nothing
                            ' and the loop is skipped. In that case True is returned with no rows
                            ' written.
                            Return True
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                        Return False
                    End Try
                End Using
            Catch ex2 As Exception
                ueh.HandleException(ex2, True)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Works like the SSG-level writer over StationLevelFlowTotals, with one difference. The
        ''' station ID comes from ctl.GetStationByIndex, and any lookup failure gives a StationID of
        ''' -1 instead of stopping the batch.
        ''' </summary>
        Public Shared Function AddACCStationLevelFlowHistories(ByVal conn As SqlConnection, ByRef ctl As ControllerBase) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("IMMSSQL2005DBAccess")
            Try
                Dim szConnectionString As String = ApplicationFeaturesManager.CurrentConnectionString

                Using myConn As New SqlConnection(szConnectionString)
                    Try
                        myConn.Open()
                        Using SqlCmd As New SqlCommand()

                            SqlCmd.Connection = myConn

                            Dim acc As ACCController = CType(ctl, ACCController)
                            If Not acc Is Nothing Then
                                ' Read once, so every station row carries the same CommDate and
                                ' CommTime from this structure.
                                Dim f As structFlowTotals = acc.StationLevelFlowTotals

                                'store flows for each station
                                Dim i As Integer = 1 'entry
                                Try
                                    ' No Flow array means no station rows. The method returns True
                                    ' straight away, before the Return below.
                                    If f.Flow Is Nothing Then
                                        'do nothing
                                        Return True
                                    End If
                                Catch ex As Exception
                                    Return True
                                End Try

                                ' One pass per flow entry; i is the 1-based station number of the
                                ' current entry.
                                For Each fs As structFlowDetail In f.Flow


                                    'start a new entry in each case
                                    SqlCmd.Parameters.Clear()

                                    ' Same filter as the SSG level: an entry is written only if
                                    ' the sum of its eight period fields is above zero.
                                    With SqlCmd.Parameters
                                        'only add a new entry if at least one flow entry has a flow value
                                        If (fs.Today + fs.Yesterday + fs.ThisWeek + fs.LastWeek + fs.ThisMonth + fs.LastMonth + fs.ThisYear + fs.LastYear) > 0 Then


                                            .Add(New SqlParameter("@CommDate", f.CommDate))
                                            .Add(New SqlParameter("@CommTime", f.CommTime))

                                            'bulletproof
                                            Dim sta As Station = Nothing
                                            Try
                                                ' Unlike the SSG lookup, this passes the 1-based i
                                                ' directly. Any exception from the lookup is
                                                ' swallowed and leaves sta as Nothing.
                                                sta = ctl.GetStationByIndex(i)
                                            Catch ex As System.IndexOutOfRangeException
                                                'do nothing
                                            Catch ex As Exception
                                                'do nothing
                                            End Try

                                            'get the appropriate StationID
                                            Dim staID As Integer
                                            If sta IsNot Nothing Then
                                                staID = sta.StationID
                                            Else
                                                ' -1 marks a station that could not be resolved. The
                                                ' row is still inserted, with StationNumber set to
                                                ' i.
                                                staID = -1
                                            End If

                                            .Add(New SqlParameter("@ControllerID", ctl.ControllerID))
                                            .Add(New SqlParameter("@StationID", staID))
                                            .Add(New SqlParameter("@StationNumber", i))
                                            .Add(New SqlParameter("@TodayFlow", Val(fs.Today)))
                                            .Add(New SqlParameter("@YesterdayFlow", Val(fs.Yesterday)))
                                            .Add(New SqlParameter("@ThisWeekFlow", Val(fs.ThisWeek)))
                                            .Add(New SqlParameter("@LastWeekFlow", Val(fs.LastWeek)))
                                            .Add(New SqlParameter("@ThisMonthFlow", Val(fs.ThisMonth)))
                                            .Add(New SqlParameter("@LastMonthFlow", Val(fs.LastMonth)))
                                            .Add(New SqlParameter("@ThisYearFlow", Val(fs.ThisYear)))
                                            .Add(New SqlParameter("@LastYearFlow", Val(fs.LastYear)))

                                            SqlCmd.CommandText = "spInsert_ACCStationLevelFlowHistories"
                                            SqlCmd.CommandType = CommandType.StoredProcedure
                                            SqlCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                                            SqlCmd.ExecuteNonQuery()
                                        End If
                                    End With

                                    ' Advances for skipped entries too, so station numbers follow
                                    ' each entry's position in Flow.
                                    i += 1
                                Next
                            End If
                        End Using
                    Catch ex As Exception
                        ueh.HandleException(ex, True)
                        Return False
                    End Try
                End Using
                ' Placed after both Using blocks, so it runs only after the connection has been
                ' disposed. An exception inside the loop instead returns False from the inner
                ' Catch.
                Return True
            Catch ex2 As Exception
                ueh.HandleException(ex2, True)
                Return False
            End Try
        End Function
#End Region

        ''' <summary>
        ''' Replaces one day of detail points for a controller. It deletes rows whose ReportDate
        ''' matches the date part of RetrievalDate, then inserts each FlowPoint through
        ''' spInsert_ACCFlowDetailPoint on a connection built from connString.
        ''' </summary>
        Public Shared Function AddACCFlowPoints(ByVal ctl As ACCController, ByVal pts As ACCFlowDataPoints, ByVal connString As String) As Boolean
            Dim ueh As New UnexpectedExceptionHandler("AddACCFlowDetailPoint")
            Try
                Using myConn As New SqlClient.SqlConnection(connString)
                    ' A newly constructed connection starts closed, so this opens it before the
                    ' delete.
                    If myConn.State <> ConnectionState.Open Then
                        myConn.Open()
                    End If
                    Using delCmd As New SqlClient.SqlCommand
                        ' Deleting first means that calling this again for the same controller and
                        ' date reinserts the points rather than stacking a second set. The delete
                        ' runs as its own command before any insert.
                        delCmd.CommandText = "Delete from ACCFlowDetailPoints where controllerid = @ControllerID and ReportDate = @ReportDate"
                        delCmd.Parameters.Add(New SqlParameter("@ControllerID", ctl.ControllerID))
                        ' The .Date part drops the time of day. For example, a retrieval time of
                        ' 14:30 becomes 00:00 of the same day.
                        delCmd.Parameters.Add(New SqlParameter("@ReportDate", pts.RetrievalDate.Date))
                        delCmd.Connection = myConn
                        delCmd.CommandType = CommandType.Text
                        delCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                        delCmd.ExecuteNonQuery()
                    End Using
                    Using myCmd As New SqlClient.SqlCommand
                        ' One output parameter object is reused for every row. Parameters.Clear
                        ' removes it from the collection each pass, so it can be added again,
                        ' because a SqlParameter can belong to only one collection at a time.
                        Dim newid As New SqlParameter("@NewID", SqlDbType.Int)
                        newid.Direction = ParameterDirection.Output
                        ' Transfer is never changed, so every row is sent with @Transferring
                        ' False.
                        Dim Transfer As Boolean = False
                        Dim pointCount As Integer = 0
                        myCmd.Connection = myConn
                        For Each fp As FlowPoint In pts
                            'start a new entry in each case
                            myCmd.Parameters.Clear()

                            With myCmd.Parameters
                                .Add(New SqlParameter("@Transferring", Transfer))
                                ' Every row is sent with @PointID -1.
                                Dim flowID As Integer = -1
                                .Add(New SqlParameter("@PointID", flowID))
                                .Add(New SqlParameter("@SiteID", ctl.Site.SiteID))
                                .Add(New SqlParameter("@ControllerID", ctl.ControllerID))
                                .Add(New SqlParameter("@Flow", fp.Flow))
                                .Add(New SqlParameter("@MinuteVal", fp.MinuteVal))
                                ' The inserts pass the full RetrievalDate, including its time,
                                ' while the delete above compared only the date part.
                                .Add(New SqlParameter("@ReportDate", pts.RetrievalDate))
                                .Add(newid)
                            End With

                            myCmd.CommandText = "spInsert_ACCFlowDetailPoint"
                            myCmd.CommandType = CommandType.StoredProcedure
                            myCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                            myCmd.ExecuteNonQuery()

                            pointCount += 1
                            ' Stops after the 1441st insert and ignores any later points. For
                            ' example, 1500 points produce 1441 rows.
                            If pointCount >= 1441 Then
                                Exit For
                            End If
                        Next
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ' This Catch has no Return, so the function yields the Boolean default, False.
                ueh.HandleException(ex, True)
            End Try
        End Function

        'this method is not currently in use.  the above is my new method
        'which overwrites this and properly reports the error.
        'so even if loading my IMMS CAB file, they should not receive
        'the invalid cast exception when the like-date flow detail records
        'are erased and reinserted.
        Public Shared Function AddACCFlowDetailPoint(ByVal conn As SqlConnection, ByRef ctl As ACCController, Optional ByVal isTransferring As Boolean = False) As Object
            ' Uses the caller's connection and applies per-row parameters to a single command. It
            ' returns True, or False after reporting an error.
            Dim FlowList As ACCFlowDataPoints
            Dim de As New DictionaryEntry
            Dim ueh As New UnexpectedExceptionHandler("AddACCFlowDetailPoint")
            Dim SqlCmd As New SqlCommand()

            Try

                ' Opens the caller's connection only if it is Closed, and leaves it open
                ' afterwards for the caller.
                If conn.State = ConnectionState.Closed Then
                    conn.Open()
                End If
                SqlCmd.Connection = conn
                SqlCmd.CommandType = CommandType.StoredProcedure
                SqlCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout

                For Each fp As FlowPoint In ctl.ArchivedFlowDetails
                    If Not de.Value Is Nothing Then
                        FlowList = CType(de.Value, ACCFlowDataPoints)
                        With SqlCmd.Parameters
                            .Add(New SqlParameter("@Transferring", isTransferring))
                            .Add(New SqlParameter("@SiteID", ctl.Site.SiteID))
                            .Add(New SqlParameter("@ControllerID", ctl.ControllerID))
                            .Add(New SqlParameter("@Flow", fp.Flow))
                            .Add(New SqlParameter("@MinuteVal", fp.MinuteVal))
                            .Add(New SqlParameter("@ReportDate", FlowList.RetrievalDate & "'"))
                        End With
                        SqlCmd.CommandText = "spInsert_ACCFlowDetailPoint"
                        SqlCmd.CommandType = CommandType.StoredProcedure
                        SqlCmd.ExecuteNonQuery()
                        ' Clearing after each execute gives the next row an empty parameter
                        ' collection.
                        SqlCmd.Parameters.Clear()
                        ' Sets the controller's DataStatus to FlowDetailsUpdated after each insert
                        ' that runs.
                        ctl.DataStatus = DataStatus_e.FlowDetailsUpdated
                    End If
                Next
                SqlCmd.Dispose()
                Return True
            Catch ex As Exception
                ' Reports the error and returns False; SqlCmd is not disposed on this path.
                ueh.HandleException(ex, True)
                Return False
            End Try
        End Function

#End Region

#Region "Delete Methods"


        ''' <summary>
        ''' Runs spDelete_System with both the system's ID and its name. DirectCast requires idb to
        ''' be a SqlConnection; any other type throws, and the Catch then leaves the result False.
        ''' </summary>
        Public Shared Function DeleteSystem(ByVal idb As IDbConnection, ByRef sys As IMMSSystem) As Boolean
            Dim SqlCmd As New SqlCommand()
            Dim theFunction As String = "DeleteSystem"
            Dim ueh As New UnexpectedExceptionHandler(theFunction)
            Try
                ' A connection the caller passes in closed is opened here and left open after the
                ' delete.
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If


                SqlCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With SqlCmd

                    .Connection = DirectCast(idb, SqlConnection)
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@SystemID", sys.SystemID))
                    .Parameters.Add(New SqlParameter("@SystemName", sys.SystemName))
                    .CommandText = "spDelete_System"
                End With

                SqlCmd.CommandType = CommandType.StoredProcedure
                SqlCmd.ExecuteNonQuery()
                SqlCmd.Dispose()
                Return True

            Catch ex As Exception
                ' No Return follows, so a failed delete yields the Boolean default, False.
                ueh.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Runs spDelete_Site keyed only by SiteID on the caller's connection, which must be a
        ''' SqlConnection for the DirectCast to succeed.
        ''' </summary>
        Public Shared Function DeleteSite(ByVal idb As IDbConnection, ByRef sit As SiteBase) As Boolean
            Dim SqlCmd As New SqlCommand()
            Dim theFunction As String = "DeleteSite"
            Dim ueh As New UnexpectedExceptionHandler(theFunction)
            Try
                ' Opens the connection only when it is Closed and does not close it afterwards.
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If


                SqlCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With SqlCmd

                    .Connection = DirectCast(idb, SqlConnection)
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@SiteID", sit.SiteID))
                    .CommandText = "spDelete_Site"
                End With

                SqlCmd.CommandType = CommandType.StoredProcedure
                SqlCmd.ExecuteNonQuery()
                SqlCmd.Dispose()
                Return True

            Catch ex As Exception
                ' No Return follows, so the function yields False after the error is reported.
                ueh.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Runs spDelete_Controller for the controller's ID. For an ACCController it then also
        ''' calls DeleteETManualIrrRule on the same connection.
        ''' </summary>
        Public Shared Function DeleteController(ByVal idb As IDbConnection, ByRef ctl As ControllerBase) As Boolean
            Dim SqlCmd As New SqlCommand()
            Dim theFunction As String = "DeleteController"
            Dim ueh As New UnexpectedExceptionHandler(theFunction)
            Try
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If


                SqlCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With SqlCmd

                    .Connection = DirectCast(idb, SqlConnection)
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@ControllerID", ctl.ControllerID))
                    .CommandText = "spDelete_Controller"
                End With

                SqlCmd.ExecuteNonQuery()
                SqlCmd.Dispose()

                ' Runs only after spDelete_Controller succeeds; if that procedure throws, this
                ' step is skipped. The Boolean result of DeleteETManualIrrRule does not affect the
                ' True returned here.
                If TypeOf ctl Is ACCController Then
                    DeleteETManualIrrRule(idb, ctl)
                End If
                Return True


            Catch ex As Exception
                ' No Return follows, so the function yields False after the error is reported.
                ueh.HandleException(ex, True)
            End Try
        End Function

        ''' <summary>
        ''' Runs spDelete_Program keyed by the program's ProgramID on the caller's connection. That
        ''' connection must be a SqlConnection and is opened if closed.
        ''' </summary>
        Public Shared Function DeleteProgram(ByVal idb As IDbConnection, ByRef prog As ProgramBase) As Boolean
            Dim SqlCmd As New SqlCommand()
            Dim theFunction As String = "DeleteProgram"
            Dim ueh As New UnexpectedExceptionHandler(theFunction)
            Try
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If

                SqlCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With SqlCmd

                    .Connection = DirectCast(idb, SqlConnection)
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@ProgramID", prog.ProgramID))
                    .CommandText = "spDelete_Program"
                End With

                SqlCmd.CommandType = CommandType.StoredProcedure
                SqlCmd.ExecuteNonQuery()
                SqlCmd.Dispose()
                Return True

            Catch ex As Exception
                ' No Return follows, so the function yields False after the error is reported.
                ueh.HandleException(ex, True)
            End Try

        End Function

        ''' <summary>
        ''' Runs spDelete_Programs with a controller ID rather than a program ID. ctlID is passed
        ''' ByRef but is only read.
        ''' </summary>
        Public Shared Function DeletePrograms(ByVal idb As IDbConnection, ByRef ctlID As Integer) As Boolean
            Dim SqlCmd As New SqlCommand()
            Dim theFunction As String = "DeletePrograms"
            Dim ueh As New UnexpectedExceptionHandler(theFunction)
            Try
                If idb.State = ConnectionState.Closed Then
                    idb.Open()
                End If


                SqlCmd.CommandTimeout = GlobalUtility.IMMSCommandTimeout
                With SqlCmd

                    .Connection = DirectCast(idb, SqlConnection)
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.Add(New SqlParameter("@ControllerID", ctlID))
                    .CommandText = "spDelete_Programs"
                End With

                SqlCmd.CommandType = CommandType.StoredProcedure
                SqlCmd.ExecuteNonQuery()
                SqlCmd.Dispose()
                Return True

            Catch ex As Exception
                ' No Return follows, so the function yields False after the error is reported.
                ueh.HandleException(ex, True)
            End Try

        End Function

#End Region

    End Class
End Namespace
