' Pulls hourly ET weather detail (ET, rain, solar, temperature, wind, humidity) from an ACC
' controller through AccCommServer.GetETDetailData and stores it as ETDetailDataPoint rows. It
' also computes averaged ET rates from the stored data. ComBuildETDetailDataHourlyGraphs stores
' today's completed hours. AccComSyncETDetailData finds recent days without exactly 24 stored rows
' and fetches them again. Both call CreateETDailyDetailRec for the day before writing points, and
' both skip points whose six values add up to less than 0.0005. GetAveragedETDAY2DBS averages
' ETAccumulation from ETRetrievalEvent, while GetAveragedET turns the stored hourly points into a
' daily rate that can be clamped; each method opens its own SqlConnection from
' ApplicationFeaturesManager.CurrentConnectionString.
Imports System.Data.SqlClient

Imports IMSCore
Imports IMSCore.CoreFramework
Imports L337Toolkit
Imports AccServerCore
Imports AccServerCore.AccCoreFramework
Imports GenericCommManager.mdlApplicationFeatures
Imports ControllerEmulation
Imports DraraRen

Partial Public Class ACCComManager
    Implements GenericCommManager.mdlDeclarations.IACCComServer


#Region "Sync Manager"

    ''' <summary>
    ''' Stores today's completed hours of ET detail for one controller. Returns False during the
    ''' first hour after midnight, when the run is cancelled, or when an exception reaches the outer
    ''' handler, since no Return runs there and the Boolean default applies. Otherwise it returns
    ''' True, including when the controller call fails or sends back more than 24 records.
    ''' </summary>
    Private Function ComBuildETDetailDataHourlyGraphs(ByVal actionIn As GenericCommManager.mdlDeclarations.CommAction, _
                                                      ByVal controllerIn As ACCController) As Boolean
        Try
            '
            Dim lastErr As AccCore.CommErrors = Nothing
            ' lastErrObj is the boxed error slot handed to GetETDetailData by reference.
            Dim lastErrObj As Object = lastErr
            '
            ' do not allow this function to execute during the first hour of the day
            '
            Dim reportCookieDateTime As DateTime = Now.AddHours(-1)
            ' Midnight today is the cut-off: only records that map to a time after it are written
            ' below.
            Dim reportCookieMidnight As DateTime = Now.Date
            ' Offset between record index and hour of day. Example: at 14:30 the request time is
            ' 13:30, so the offset is 23 - 13 = 10, and records 10 through 23 become hours 0
            ' through 13.
            Dim reportCookiedatemarkerform As Integer = 23 - reportCookieDateTime.Hour
            '
            If Now.TimeOfDay.TotalMinutes < 60.0 Then
                ' Before 01:00 the request time falls on yesterday, so there is no completed hour
                ' of today to store.
                Return False
            End If
            '
            Dim myData() As structETDetailData = Nothing
            '
            If ComCancelled Then
                Return False
            End If
            '
            WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & ": Retrieving Todays ET Detail Data", False, controllerIn.HasSeparateDebugFile)
            '
            If AccCommServer.GetETDetailData(controllerIn.ControllerAddress, reportCookieDateTime, myData, lastErrObj) Then
                ' Index of the current record in myData; record 23 is treated as the hour that
                ' contains the request time.
                Dim datamarkerHour As Integer = 0
                '
                If ComCancelled Then
                    Return False
                End If
                WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                                          ": RetrieveTodaysETDetailData = OK", False, controllerIn.HasSeparateDebugFile)
                '
                ' fix of Case 12385
                ' check the number of records returned to pevent deleting the data when it is
                ' possible that the ACC returned incomplete set of data due to coms failure.
                '
                If myData.Length <= 24 Then
                    ' Runs only when at most 24 records arrived, so a longer reply leaves the
                    ' stored day untouched. It runs even when the reply is empty.
                    CreateETDailyDetailRec(controllerIn, reportCookieDateTime.Date)
                    ' One connection is shared by every point written in the loop.
                    Using tmpConnection As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                        For Each aDetailObject As structETDetailData In myData
                            Dim pointtmp As New ETDetailDataPoint
                            pointtmp.Controller = controllerIn
                            ' Every point gets the request time's date, which is today once the
                            ' first hour has passed.
                            pointtmp.DateMarker = reportCookieDateTime.Date
                            ' do not record data for today not yet slapped by IMMS server
                            If reportCookieDateTime.AddHours(-(23 - datamarkerHour)) > reportCookieMidnight Then
                                With pointtmp
                                    ' Values are rounded to two decimals before the emptiness test
                                    ' and the write.
                                    .ET = Math.Round(aDetailObject.ETAccumulation, 2)
                                    .Rain = Math.Round(aDetailObject.Rainfall, 2)
                                    .Solar = Math.Round(aDetailObject.SolarRadiation, 2)
                                    .Temp = Math.Round(aDetailObject.Temperature, 2)
                                    .Wind = Math.Round(aDetailObject.WindSpeedAvg, 2)
                                    .Humidity = Math.Round(aDetailObject.Humidity, 2)
                                    ' Since at most 24 records reach the loop, the index never
                                    ' passes 23 here; the Else would end the loop if it did.
                                    If datamarkerHour <= 23 Then
                                        ' Converts the record index to the hour of day using the
                                        ' offset computed above.
                                        .HourMarker = datamarkerHour - reportCookiedatemarkerform
                                        Dim dataValue As Double = 0.0
                                        ' A point whose six rounded values add up to less than
                                        ' 0.0005 is treated as empty and not written.
                                        dataValue = .ET + .Rain + .Solar + .Temp + .Wind + .Humidity
                                        If dataValue >= 0.0005 Then
                                            Try
                                                ' A failed write is logged and the loop moves on to
                                                ' the next hour.
                                                .WriteToDB(tmpConnection)
                                            Catch ex As Exception
                                                WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                                                                          ": Failed to write ET Detail Data Point: " & .HourMarker & " - " & ex.Message, controllerIn.HasSeparateDebugFile, False)
                                            End Try
                                        End If
                                    Else
                                        Exit For
                                    End If
                                End With
                            End If
                            ' The index also advances for skipped records, so it stays aligned
                            ' with the positions in myData.
                            datamarkerHour += 1
                        Next
                    End Using
                End If
            Else
                ' A failed retrieval is only logged, and the function still returns True.
                WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                                          ": RetrieveTodaysETDetailData = Failed", False, controllerIn.HasSeparateDebugFile)
            End If
            '
            Return True
            '
        Catch ex As Exception
            ' Execution then falls through to End Function, so the result is False.
            mUnknownExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Adds each of the last 1 to 6 days that lacks exactly 24 stored rows to BAnyOutOfData. It
    ''' then re-reads every listed day from the controller and replaces its rows. The list is
    ''' appended to, not cleared, so dates the caller passed in are retrieved too and can appear
    ''' twice. Returns True only when the list is non-empty, no write fails and the run isn't
    ''' cancelled.
    ''' </summary>
    Private Function AccComSyncETDetailData(ByVal actionin As GenericCommManager.mdlDeclarations.CommAction, _
                                             ByVal controllerIn As ACCController, _
                                             ByRef BAnyOutOfData As List(Of Date), _
                                             Optional ByVal maxPreviousdayDataToSync As Integer = 6) As Boolean
        ' Any exception not caught by the inner handlers, such as myData coming back as Nothing,
        ' goes to the SyncMGR handler and yields False.
        Try
            ' Set by any failed point write; once True, the function ends returning False.
            Dim fail As Boolean = False
            Dim bctmp As SqlCommand
            Dim dt As DataTable
            ' Captured once so every checked day is counted back from the same instant, even if
            ' the loop runs across midnight.
            Dim timeNowlocal As Date = Now

            WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                                      ": Entering function RetrieveETDetailData", False, controllerIn.HasSeparateDebugFile)

            ' This connection serves only the row-count checks; the retrieval pass opens its own.
            Using conETDATAPOINT As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                Using da As New SqlDataAdapter
                    Try
                        '
                        ' find out days with any ET Detail Data records missing to get the previous 6 days
                        '
                        ' create a table list
                        '
                        If BAnyOutOfData Is Nothing Then
                            ' The caller may pass Nothing; a new list is then handed back through
                            ' the ByRef parameter.
                            BAnyOutOfData = New List(Of Date)
                        End If
                        '
                        If maxPreviousdayDataToSync <= 1 Then
                            ' Together with the next check this clamps the window to 1–6 days: 0
                            ' or a negative value checks only yesterday, and 10 checks six days.
                            maxPreviousdayDataToSync = 1
                        End If
                        '
                        If maxPreviousdayDataToSync > 6 Then
                            maxPreviousdayDataToSync = 6
                        End If
                        '
                        For i = 1 To maxPreviousdayDataToSync
                            '
                            ' find out dates to retrieve from ACC
                            '
                            Dim CTime As Date = timeNowlocal.Date
                            ' i = 1 is yesterday; the last i is maxPreviousdayDataToSync days
                            ' before today.
                            Dim previousDay As Date = CTime.AddDays(-i)
                            '
                            bctmp = New SqlCommand
                            '
                            Using bctmp
                                ' A query error for one day lists that day for retrieval.
                                Try
                                    With bctmp
                                        .CommandTimeout = GlobalUtility.IMMSCommandTimeout
                                        .Connection = conETDATAPOINT
                                        .CommandType = CommandType.Text
                                        ' Reads all stored points for one controller and day; only
                                        ' the number of rows is used.
                                        .CommandText = "select * from ETDetailDataPoints where [controllerID] = @ControllerID" & _
                                                       " and [datemarker] = @DateMarker"
                                        .Parameters.AddWithValue("@ControllerID", controllerIn.ControllerID)
                                        ' Sent as a DateTime so the match is against midnight of
                                        ' that day.
                                        .Parameters.Add("@DateMarker", SqlDbType.DateTime).Value = previousDay.Date
                                        da.SelectCommand = bctmp
                                        ' The connection is opened on the first day checked and
                                        ' reused for the later days.
                                        If conETDATAPOINT.State = ConnectionState.Closed Then
                                            conETDATAPOINT.Open()
                                        End If
                                        '
                                        dt = New DataTable
                                        Using dt
                                            da.Fill(dt)
                                            ' A complete day has one row per hour; 0, 23 or 25
                                            ' rows all list the day for retrieval.
                                            If dt.Rows.Count <> 24 Then
                                                BAnyOutOfData.Add(previousDay)
                                            End If
                                        End Using
                                    End With
                                Catch ex As Exception
                                    ' For example, a timeout or a failed Open lists the day, so
                                    ' the retrieval pass still tries it.
                                    BAnyOutOfData.Add(previousDay)
                                End Try
                            End Using
                        Next
                    Catch ex As Exception

                    End Try
                End Using

                Try
                    ' Closed explicitly before disposal; any exception from Close is ignored.
                    conETDATAPOINT.Close()
                Catch ex As Exception

                End Try
            End Using
            '
            If BAnyOutOfData.Count <> 0 Then
                ' The count includes dates supplied by the caller and any duplicates.
                WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                                          ": ET Detail Data - Days to Retrieve = " & BAnyOutOfData.Count, False, controllerIn.HasSeparateDebugFile)
            End If

            ' One connection is used for every point written during retrieval.
            Using ACCETDetailConn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                ' Runs in list order: dates from the caller first, then missing days from
                ' yesterday backwards.
                For Each RetrieveDate As Date In BAnyOutOfData

                    Dim lastErrObj As Object
                    Dim lastErr As AccCore.CommErrors = Nothing
                    ' convert the result to the object and then back to CommError because
                    ' the VB compiler does nit garantee execution order of subsequent statements in a computation
                    lastErrObj = lastErr
                    '
                    ' get everything from the 00 hours
                    '
                    Dim reportCookieDateTime As Date = RetrieveDate.AddHours(23)
                    Dim myData() As structETDetailData = Nothing

                    If ComCancelled Then
                        ' Cancellation stops the whole sync with False, and later days in the list
                        ' are left unprocessed.
                        Return False
                    End If

                    WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                              ": CommServer.GetETDetailData for " & reportCookieDateTime, False, controllerIn.HasSeparateDebugFile)

                    ' A failed call for one day is logged in the Else and does not set fail.
                    If AccCommServer.GetETDetailData(controllerIn.ControllerAddress, reportCookieDateTime, myData, lastErrObj) Then
                        Dim datamarkerhour As Integer = 0
                        '
                        If ComCancelled Then
                            ' Cancellation during the controller call is checked again before the
                            ' stored day is changed.
                            Return False
                        End If
                        ' fix of Case 12234
                        ' delete existing ET Detail Data 
                        If myData.Length <= 24 Then
                            ' delete existing ET Detail Data 
                            WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                                      ": Deleting ET Detail Data for " & reportCookieDateTime.Date, controllerIn.HasSeparateDebugFile, False)
                            ' Only reached when the reply has at most 24 records, so an oversized
                            ' reply leaves the day as it is stored.
                            CreateETDailyDetailRec(controllerIn, reportCookieDateTime.Date)

                            WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & ": Retrieving ET Detail Data: Date = (" & _
                                  reportCookieDateTime.Date.ToShortDateString() & " ) Time: (" & _
                                  reportCookieDateTime.Date.ToLongTimeString() & ")", False, False)

                            ' Every point of the day is written through the shared retrieval
                            ' connection.
                            For Each aDetailObject As structETDetailData In myData

                                Dim pointtmp As New ETDetailDataPoint
                                With pointtmp
                                    .Controller = controllerIn
                                    .DateMarker = reportCookieDateTime.Date
                                    .ET = Math.Round(aDetailObject.ETAccumulation, 2)
                                    .Rain = Math.Round(aDetailObject.Rainfall, 2)
                                    .Solar = Math.Round(aDetailObject.SolarRadiation, 2)
                                    .Temp = Math.Round(aDetailObject.Temperature, 2)
                                    .Wind = Math.Round(aDetailObject.WindSpeedAvg, 2)
                                    .Humidity = Math.Round(aDetailObject.Humidity, 2)
                                    '
                                    If datamarkerhour <= 23 Then
                                        ' Here the record index is the hour of day without any
                                        ' offset.
                                        .HourMarker = datamarkerhour
                                        Dim dataValue As Double = 0.0
                                        dataValue = .ET + .Rain + .Solar + .Temp + .Wind + .Humidity
                                        ' Same 0.0005 emptiness test as for today; here a skipped
                                        ' point is logged as invalid.
                                        If dataValue >= 0.0005 Then
                                            Try
                                                .WriteToDB(ACCETDetailConn)
                                            Catch ex As Exception
                                                ' One failed write makes the whole call return
                                                ' False, yet the remaining points and days are still
                                                ' processed.
                                                fail = True
                                                WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                                                                          ": Failed to write ET Detail Data Point: " & .HourMarker & " - " & ex.Message, controllerIn.HasSeparateDebugFile, False)
                                            End Try
                                        Else
                                            WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                                                                      ": Invalid ET Detail Data Point: " & .HourMarker, controllerIn.HasSeparateDebugFile, False)
                                        End If
                                    Else
                                        ' Only reached past index 23, which the length check above
                                        ' rules out.
                                        Exit For
                                    End If
                                    ' Also advances for invalid points, so hour markers stay
                                    ' aligned with the reply.
                                    datamarkerhour += 1
                                End With
                            Next
                        End If
                    Else
                        ' Not counted as a failure, so a controller that can't be reached still
                        ' gives True when the list is non-empty.
                        WriteToCommLog(controllerIn.Site.FullName & ", " & controllerIn.FullName & _
                            ": Invalid ET Detail Data Point: GetETDetailData failed. Last error = " & _
                            AccCommServer.LastCommError, False, controllerIn.HasSeparateDebugFile)
                        ' fix for case 12234 -- do not fail
                    End If
                Next
                ' fail is set when a write fails; otherwise the result depends only on whether any day was listed.
                If fail = True Then
                    ' fail
                Else
                    ' proceed
                    If BAnyOutOfData.Count > 0 Then
                        ' found out of snc data
                        ' proceed
                        Return True
                    Else

                    End If
                End If
            End Using
        Catch ex As Exception
            ' The function then ends without a Return and yields False.
            Dim objUnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("SyncMGR")
            objUnexpectedExceptionHandler.HandleException(ex, True)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Average daily ETAccumulation from ETRetrievalEvent over the days before today. Returns -1
    ''' when fewer than 3 distinct calendar dates have events in the window or the count can't be
    ''' read. Otherwise it returns the sum divided by daysTolookBACK. It returns 0.0, the Double
    ''' default, when the sum can't be converted or an exception occurs.
    ''' </summary>
    Private Function GetAveragedETDAY2DBS(ByVal daysTolookBACK As Integer, ByVal controllerIn As IETController) As Double
        Try
            ' Joined with the parameter name, this gives "where controllerid = @ControllerID" in
            ' both queries.
            Const ControllerConstANDclause As String = "where controllerid = "
            '
            Dim CTime As Date = Now.Date
            ' One second before today's midnight. With daysTolookBACK = 7 the window runs from
            ' 23:59:59 eight days ago up to, but not including, today's midnight.
            Dim previousDay As Date = CTime.AddSeconds(-1)
            Dim CurrentDay As Date = CTime.Date
            Dim commandstring As String
            '
            'Case 12295
            Using tmpConnection As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                '
                If Not tmpConnection.State = ConnectionState.Open Then
                    ' open the connection
                    tmpConnection.Open()
                End If
                '
                ' first check if we have at least 3 days of data
                '
                commandstring = "select count(distinct CONVERT(varchar, retrievaltime, 101)) as DateCount from ETRetrievalEvent " & _
                                ControllerConstANDclause & "@ControllerID" & _
                                " and RetrievalTime >= DATEADD (day , @NumOfDays,@PreviousDay) and RetrievalTime < @CurrentDay"
                '
                Dim sqlCommandtmp As New SqlCommand(commandstring, tmpConnection)
                ' Counts calendar dates, not events, because style 101 reduces each RetrievalTime
                ' to its date text.
                Using (sqlCommandtmp)
                    sqlCommandtmp.Parameters.AddWithValue("@ControllerID", controllerIn.ControllerID)
                    sqlCommandtmp.Parameters.Add("@NumOfDays", SqlDbType.Int).Value = -daysTolookBACK
                    sqlCommandtmp.Parameters.Add("@PreviousDay", SqlDbType.DateTime).Value = previousDay
                    sqlCommandtmp.Parameters.Add("@CurrentDay", SqlDbType.DateTime).Value = CurrentDay
                    Dim returnValue As Short
                    ' ExecuteScalar gives Nothing only when no row comes back.
                    Dim tmpObj As Object = sqlCommandtmp.ExecuteScalar
                    Try
                        If tmpObj IsNot Nothing Then
                            returnValue = Convert.ToInt16(tmpObj)
                            ' Fewer than 3 dates means too little history, reported as -1. A zero
                            ' or negative daysTolookBACK leaves at most one date in the window, so
                            ' it returns -1 here before any division.
                            If returnValue >= 3 Then
                            Else
                                Return -1
                            End If
                        Else
                            Return -1
                        End If
                    Catch ex As Exception
                        Return -1
                    End Try
                End Using
                '
                ' retrieve Average ET
                '
                commandstring = "select sum(ETAccumulation) as TotalET from ETRetrievalEvent " & _
                                 ControllerConstANDclause & "@ControllerID" & _
                                 " and RetrievalTime >= DATEADD (day , @NumOfDays,@PreviousDay) and RetrievalTime < @CurrentDay"
                ' Uses the same window and parameters as the count, but sums ETAccumulation.
                Dim SqlCommand2 As New SqlCommand(commandstring, tmpConnection)
                Using (SqlCommand2)
                    SqlCommand2.Parameters.AddWithValue("@ControllerID", controllerIn.ControllerID)
                    SqlCommand2.Parameters.Add("@NumOfDays", SqlDbType.Int).Value = -daysTolookBACK
                    SqlCommand2.Parameters.Add("@PreviousDay", SqlDbType.DateTime).Value = previousDay
                    SqlCommand2.Parameters.Add("@CurrentDay", SqlDbType.DateTime).Value = CurrentDay
                    '
                    Dim tmpObj As Object = SqlCommand2.ExecuteScalar
                    Try
                        Dim dblValueTmp As Double = Convert.ToDouble(tmpObj) / daysTolookBACK
                        Return dblValueTmp
                    Catch ex As Exception

                    End Try
                End Using
            End Using
            '
        Catch ex As Exception
            ' Errors such as a failed Open end here, and the function returns 0.0.
            Dim objUnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("SyncMGR")
            objUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Function

    ' modified for All-in solution
    Private Function GetAveragedET(ByVal daysTolookBack As Integer, _
                                        ByRef controllerIn As IETController, _
                                        ByRef etretrivalCookie As ETRetrivalEvent) As Double
        ' Starts as the controller's ETCoast. That value is returned for daysTolookBack = 0, when
        ' the query reports 0 or throws, and from the outer handler. Otherwise the result is
        ' derived from the hourly points in ETDetailDataPoints and may be clamped. The ByRef
        ' arguments are never reassigned.
        Dim toreturnVAL As Double = controllerIn.ETCoast
        Try
            Dim CurrentPointsCount As Integer = 0
            Dim PointvalueSUM As Double = 0.0
            Dim returnValue As Double = 0.0
            '
            ' return the current ET rate in Inches/ day it is hour to hour average
            '

            If daysTolookBack = 0 Then
                ' always return the current ET rate in Inches because midday it will be way off
                '
                toreturnVAL = toreturnVAL
                '
            Else
                ' Reached only for a nonzero daysTolookBack; a negative value puts the start after
                ' the end, so no rows match.
                Using tmpConnection As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)
                    '
                    If Not tmpConnection.State = ConnectionState.Open Then
                        ' open the connection
                        tmpConnection.Open()
                    End If
                    '
                    ' new implemantation
                    '
                    Dim parameterSumET As New SqlParameter("@SumET", SqlDbType.Float)
                    ' Output parameters carry SUM(ET) and COUNT(*) back from the single SELECT.
                    parameterSumET.Direction = ParameterDirection.Output
                    Dim paramaterPointRetrieved As New SqlParameter("@PointCount", SqlDbType.Int)
                    paramaterPointRetrieved.Direction = ParameterDirection.Output
                    Dim parameterStartPoint As New SqlParameter("@StartPoint", SqlDbType.DateTime)
                    ' The window runs from midnight daysTolookBack days ago up to, but not
                    ' including, midnight today, so today's partial data is left out.
                    parameterStartPoint.Value = DateAdd(DateInterval.Day, -daysTolookBack, Now.Date)
                    Dim parameterEndPoint As New SqlParameter("@EndPoint", SqlDbType.DateTime)
                    parameterEndPoint.Value = Now.Date
                    Dim ControllerConst As String = "SELECT @SumET = sum(ET), @PointCount = Count(*) FROM ETDetailDataPoints WHERE " & _
                                                    "controllerid = @ControllerID" & _
                                                     " AND datemarker >= @StartPoint and " & _
                                                     "datemarker < @EndPoint AND ET <> 2.55"
                    ' do not include invalid ET data where ET = 2.55
                    Dim SqlCommand1 As New SqlCommand(ControllerConst, tmpConnection)
                    Using SqlCommand1
                        ' attach parameters to command object
                        '
                        Dim resultCode As Integer
                        Try
                            SqlCommand1.Parameters.Add(parameterSumET)
                            SqlCommand1.Parameters.Add(paramaterPointRetrieved)
                            SqlCommand1.Parameters.Add(parameterStartPoint)
                            SqlCommand1.Parameters.Add(parameterEndPoint)
                            SqlCommand1.Parameters.AddWithValue("@ControllerID", controllerIn.ControllerID)
                            ' Any nonzero result reads the output values; a result of 0 returns
                            ' ETCoast.
                            resultCode = SqlCommand1.ExecuteNonQuery()
                            If Not resultCode = 0 Then
                                CurrentPointsCount = paramaterPointRetrieved.Value
                                ' With no matching rows SUM is NULL, and assigning DBNull to a
                                ' Double throws, so the catch returns ETCoast.
                                PointvalueSUM = parameterSumET.Value
                            Else
                                Return toreturnVAL
                            End If
                        Catch ex As Exception
                            Return toreturnVAL
                        End Try
                    End Using
                    '
                    ' let's make sure we have at least 12 hours of data per day
                    '
                    If CurrentPointsCount >= (12.0 * daysTolookBack) Then
                        ' Requires an average of at least 12 points per day; with fewer,
                        ' returnValue stays 0.0. The divisor reduces to count/24, so the result is
                        ' 24 times the mean hourly ET. Example: 3 days, 60 points, sum 1.5: 60 ≥
                        ' 36, divisor 3 × 60/72 = 2.5, result 0.6.
                        returnValue = PointvalueSUM / _
                                      (daysTolookBack * (CurrentPointsCount / (24 * daysTolookBack)))
                        '
                    End If
                    '
                End Using
                '
                If Not (etretrivalCookie.ETMode = ControllerEmulation.SharedLib.ETMode.Solar) Then
                    ' Reached only outside Solar ET mode, so Solar mode is never clamped.
                    ' etretrivalCookie must not be Nothing, or the outer handler returns ETCoast.
                    If Not (returnValue = -1.0) Then
                        If controllerIn.ETRateMinMaxEnforced Then
                            '
                            ' return the current ET rate in Inches/ day it is hour to hour average
                            '
                            If returnValue < controllerIn.ETRateMin Then
                                ' With enforcement on, the 0.0 left by too few points is raised to
                                ' ETRateMin.
                                returnValue = controllerIn.ETRateMin
                            Else
                                If returnValue > controllerIn.ETRateMax Then
                                    ' Values above ETRateMax are capped; values within the range
                                    ' pass unchanged.
                                    returnValue = controllerIn.ETRateMax
                                End If
                            End If
                            '
                        End If
                    End If
                End If
                ' Replaces ETCoast even when returnValue is the 0.0 left by too few points and no
                ' clamp applies.
                toreturnVAL = returnValue
            End If
            Return toreturnVAL
            '
        Catch ex As Exception
            Dim objUnexpectedExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("SyncMGR")
            objUnexpectedExceptionHandler.HandleException(ex, True)
            ' This is still ETCoast for failures in the database work, since returnValue is only
            ' copied over after it.
            Return toreturnVAL
        End Try
    End Function
#End Region

End Class
