' Shows a controller's recorded ET and rain totals for today, yesterday, the last two days and the
' last seven days in a user control. Assigning Controller captures the site system, puts the
' controller's ET units into two captions and calls Populate. PopulateET takes a background-worker
' DoWork argument and moves itself onto the control's thread. It then picks whose records to read
' and whether they come from manual detail data points or from retrieval events. It runs one SUM
' query per label over a single SQL connection and reports progress at 25, 50, 75 and 100 as each
' group finishes. A failing or empty sum changes only its own label to the CTLC_NA_2149 text,
' while other exceptions go to the exception handler.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports ControllerEmulation.SharedLib
Imports IMSCore.CoreFramework
Imports L337Toolkit
Imports GenericCommManager
Imports RenvaVio.ctlPOCMaintenance

Partial Public Class ctlETandRainValues
    Inherits System.Windows.Forms.UserControl

#Region "Events"

#End Region

#Region "Variables"

    ''' <summary>
    ''' System object of the assigned controller's site; the Controller setter overwrites it, so a
    ''' value set through SystemObject lasts only until the next non-null controller assignment.
    ''' </summary>
    Private WithEvents _priam As IMMSSystem
    ''' <summary>
    ''' Receives the exceptions that escape PopulateET, tagged with this control's name.
    ''' </summary>
    Private _exceptionhdlr As New UnexpectedExceptionHandler("ctlETandRainValues")

#End Region

#Region "Properties"

    ''' <summary>
    ''' Setting a non-null controller replaces the system object and writes the controller's ET rate
    ''' unit text into the two rate captions before calling Populate. Setting Nothing only clears
    ''' the field and leaves every label as it was.
    ''' </summary>
    Public Property Controller() As IMSCore.CoreFramework.ControllerBase
        Get
            Return _controller
        End Get

        Set(ByVal Value As IMSCore.CoreFramework.ControllerBase)

            _controller = Value
            If (Not Value Is Nothing) Then

                _priam = _controller.Site.System

                If (Value.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons) Then
                End If

                lblComputedETRate.Text = String.Format(I18n.GetString("CTLE_ETCOAST_1408"), Value.ETRateUnitsDisplayText)
                lbl24Hour.Text = String.Format(I18n.GetString("CTLE_MANUALE_1409"), Value.ETRateUnitsDisplayText)

                Populate()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Plain accessor for the system object; setting it refreshes no labels.
    ''' </summary>
    Public Property SystemObject() As IMMSSystem
        Set(ByVal value As IMMSSystem)
            _priam = value
        End Set
        Get
            Return _priam
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Fills the ET and rain labels from the database. Label writes must happen on the control's
    ''' thread, so a call from another thread re-enters itself through Invoke with the same argument
    ''' and returns. The whole body, queries included, then runs on the thread that owns the control
    ''' while the caller waits.
    ''' </summary>
    Private Sub PopulateET(ByVal e as ComponentModel.DoWorkEventArgs)
        Try
            If (me.InvokeRequired) Then
                me.Invoke(New OnWaterApplicationDelegate(AddressOf PopulateET), New Object() {e})
            Else
                dim timeOfDay as system.timespan = Timespan.Parse("11:59:59")
                dim yesterday as DateTime = System.DateTime.Now.Date.AddSeconds(timeOfDay.TotalSeconds)

                ' With no controller assigned nothing is queried and every label keeps its
                ' previous text.
                If (_controller Is Nothing) Then  Exit Sub
                Dim stationController as ControllerBase = _controller

                ' Without an ET source each ET label shows the CTLC_NA_2149 text, while the rain
                ' labels are left untouched and no progress is reported.
                If (_controller.ETSource Is Nothing) Then
                    Me.lblET_TodayValue.Text = I18n.GetString("CTLC_NA_2149")
                    Me.lblET_YesterdayValue.Text = I18n.GetString("CTLC_NA_2149")
                    Me.lblET_2dayValue.Text = I18n.GetString("CTLC_NA_2149")
                    Me.lblET_7dayValue.Text = I18n.GetString("CTLC_NA_2149")
                Else
                    ' A controller that is not its own ET source reads its ET source's records
                    ' when it is locked to that source or is in manual ET mode, and otherwise
                    ' reads its own. For example, an unlocked controller in automatic mode keeps
                    ' its own ID in every query below.
                    If (Not _controller.IsETSource) Then
                        If (_controller.LockWithETSource) Then
                            stationController = _controller.ETSource
                        ElseIf (_controller.ETMode = ETMode.ManualMode) Then
                            stationController = _controller.ETSource
                        End If
                    End If

                    Dim isManualMode As Boolean = False
                    ' Manual mode comes from the controller whose records are read, not from the
                    ' assigned one. A manual-mode controller whose source runs in automatic mode
                    ' therefore ends up querying retrieval events.
                    If (stationController.ETMode = ETMode.ManualMode) Then
                        isManualMode = True
                    Else
                        isManualMode = False
                    End If

                    ' Every sum is multiplied by mUnit. A factor of 1 leaves the sum in inches.
                    ' Any flow unit other than gallons scales it by InchesToMillimeters(1) and
                    ' switches the captions to the millimetre strings. The check uses the site
                    ' system of the controller being read.
                    Dim mUnit As Double = 1
                    Dim units, unitsRate As String
                    If (stationController.Site.System.WaterFlowUnit <> ControllerEmulation.FlowUnit_e.Gallons) Then
                        mUnit = ControllerBase.InchesToMillimeters(1)
                        units = I18n.GetString("CTLE_MM_1410")
                        unitsRate = I18n.GetString("CTLE_MMDAY_1411")
                    Else
                        units = I18n.GetString("CTLE_IN_1412")
                        unitsRate = I18n.GetString("CTLE_INDAY_1413")
                    End If

                    ' One connection serves all seven queries, and Using closes it on exit,
                    ' including when an exception reaches the outer handler.
                    Using objConn As New SqlConnection(ApplicationFeaturesManager.CurrentConnectionString)

                        Dim Query As String
                        ' Manual mode sums the ET of each detail data point and skips rows whose
                        ' ET is exactly 2.55, while automatic mode sums the ET accumulation of
                        ' each retrieval event. Both count every row stamped at or after midnight
                        ' today.
                        If (isManualMode) Then
                            Query = "select sum(ET) as TotalET from ETDetailDataPoints where controllerid = @controllerId" &
                                    " and datemarker >= @today" &
                                    " and (ET <> 2.55)"
                        Else
                            Query = "select sum(ETAccumulation) as TotalET from ETRetrievalEvent where controllerid = @controllerId" &
                                    " and RetrievalTime >= @today"
                        End If
                        ' The connection is opened only if it is closed, a check repeated before
                        ' each query so one open connection is reused by every command.
                        If (objConn.State = ConnectionState.Closed) Then objConn.Open()

                        Using etCmd As New SqlCommand(Query, objConn)
                            etCmd.Parameters.AddWithValue("@controllerId", stationController.ControllerID)
                            etCmd.Parameters.AddWithValue("@today", Now.Date())
                            Dim etObj As Object = etCmd.ExecuteScalar
                            Try
                                Dim eT As Double = Convert.ToDouble(etObj) * mUnit
                                Me.lblET_TodayValue.Text = eT.ToString("N3") + " " + units
                            Catch ex As Exception
                                Me.lblET_TodayValue.Text = I18n.GetString("CTLC_NA_2149")
                            End Try
                        End Using

                        ' Only the manual-mode rain queries filter on ET and rain values. Today's
                        ' ET query filters on ET values only.
                        If (isManualMode) Then
                            Query = "select sum(rain) as TotalRain from ETDetailDataPoints where controllerid = @controllerId" &
                                               " and datemarker >= @today" &
                                               " and (ET <> 2.55) and (rain < 20)"
                        Else
                            ' Automatic mode sums each retrieval event's rain accumulation with no
                            ' value filters.
                            Query = "select sum(rainAccumulation) as TotalRain from ETRetrievalEvent where controllerid = @controllerId" &
                                               " and RetrievalTime >= @today"

                        End If
                        If (objConn.State = ConnectionState.Closed) Then objConn.Open()

                        Using rainCmd As New SqlCommand(Query, objConn)
                            rainCmd.Parameters.AddWithValue("@controllerId", stationController.ControllerID)
                            rainCmd.Parameters.AddWithValue("@today", Now.Date())
                            Dim rainObj As Object = rainCmd.ExecuteScalar
                            Try
                                Dim rain As Double = Convert.ToDouble(rainObj) * mUnit
                                Me.lblRainTodayValue.Text = rain.ToString("N3") + " " + units
                            Catch ex As Exception
                                Me.lblRainTodayValue.Text = I18n.GetString("CTLC_NA_2149")
                            End Try
                        End Using
                        ' Progress reaches 25 once today's ET and rain are shown; because this
                        ' runs inside Invoke, ReportProgress is called from the control's thread.
                        _ETDataworker.ReportProgress(25)

                        If (objConn.State = ConnectionState.Closed) Then objConn.Open()
                        ' When today is day D, @yesterday is 23:59:59 on D-1, and DATEADD(day, -1)
                        ' moves the start to 23:59:59 on D-2. With the upper bound of midnight on
                        ' D, the window covers all of D-1 plus the final second of D-2.
                        yesterday = System.DateTime.Now.Date.AddSeconds(-1)
                        Dim today As Date = Now.Date()
                        If (isManualMode) Then
                            Query = "select sum(ET) as TotalET from ETDetailDataPoints where controllerid = @controllerId" &
                                                " and datemarker >= DATEADD (day , -1, @yesterday)" &
                                                " and datemarker < @today" &
                                                " and (ET <> 2.55)"
                        Else
                            Query = "select sum(ETAccumulation) as TotalET from ETRetrievalEvent where controllerid = @controllerId" &
                                                " and RetrievalTime >= DATEADD (day , -1, @yesterday)" &
                                                " and RetrievalTime < @today"

                        End If

                        Using etCmd As New SqlCommand(Query, objConn)
                            etCmd.Parameters.AddWithValue("@controllerId", stationController.ControllerID)
                            etCmd.Parameters.AddWithValue("@yesterday", yesterday)
                            etCmd.Parameters.AddWithValue("@today", today)
                            Dim etObj As Object = etCmd.ExecuteScalar
                            Try
                                Dim eT As Double = Convert.ToDouble(etObj) * mUnit
                                Me.lblET_YesterdayValue.Text = eT.ToString("N3") + " " + units
                            Catch ex As Exception
                                Me.lblET_YesterdayValue.Text = I18n.GetString("CTLC_NA_2149")
                            End Try
                        End Using

                        ' Yesterday's rain uses the same window as yesterday's ET, and in manual
                        ' mode it also drops rows whose rain is 20 or more.
                        If (isManualMode) Then
                            Query = "select sum(rain) as TotalRain from ETDetailDataPoints where controllerid = @controllerId" &
                                                " and datemarker >= DATEADD (day , -1, @yesterday)" &
                                                " and datemarker < @today" &
                                                " and (ET <> 2.55)" &
                                                " and (rain < 20)"

                        Else
                            Query = "select sum(rainAccumulation) as TotalRain from ETRetrievalEvent where controllerid = @controllerId" &
                                                " and RetrievalTime >= DATEADD (day , -1, @yesterday)" &
                                                " and RetrievalTime < @today"

                        End If
                        If (objConn.State = ConnectionState.Closed) Then objConn.Open()

                        Using rainCmd As New SqlCommand(Query, objConn)
                            rainCmd.Parameters.AddWithValue("@controllerId", stationController.ControllerID)
                            rainCmd.Parameters.AddWithValue("@yesterday", yesterday)
                            rainCmd.Parameters.AddWithValue("@today", today)
                            Dim rainObj As Object = rainCmd.ExecuteScalar
                            Try
                                Dim rain As Double = Convert.ToDouble(rainObj) * mUnit
                                Me.lblRainYesterdayValue.Text = rain.ToString("N3") + " " + units
                            Catch ex As Exception
                                Me.lblRainYesterdayValue.Text = I18n.GetString("CTLC_NA_2149")
                            End Try
                        End Using
                        ' Progress reaches 50 after yesterday's ET and rain pair.
                        _ETDataworker.ReportProgress(50)

                        If (objConn.State = ConnectionState.Closed) Then objConn.Open()
                        ' Both bounds are read again from the clock before each group, so if
                        ' midnight passes while the queries run, the later groups use the new day.
                        yesterday = System.DateTime.Now.Date.AddSeconds(-1)
                        today = Now.Date()
                        If (isManualMode) Then
                            ' The two-day window starts at 23:59:59 on D-3 and ends before
                            ' midnight on D. It covers D-2 and D-1 plus one second of D-3 and
                            ' leaves today out.
                            Query = "select sum(ET) as TotalET from ETDetailDataPoints where controllerid = @controllerId" &
                                                " and datemarker >= DATEADD (day , -2, @yesterday)" &
                                                " and datemarker < @today" &
                                                " and (ET <> 2.55)"
                        Else
                            Query = "select sum(ETAccumulation) as TotalET from ETRetrievalEvent where controllerid = @controllerId" &
                                    " and RetrievalTime >= DATEADD (day , -2, @yesterday)" &
                                    " and RetrievalTime < @today"

                        End If

                        Using et2daysCmd As New SqlCommand(Query, objConn)
                            et2daysCmd.Parameters.AddWithValue("@controllerId", stationController.ControllerID)
                            et2daysCmd.Parameters.AddWithValue("@yesterday", yesterday)
                            et2daysCmd.Parameters.AddWithValue("@today", today)
                            Dim et2dayObj As Object = et2daysCmd.ExecuteScalar
                            Try
                                Dim eT2day As Double = Convert.ToDouble(et2dayObj) * mUnit
                                ' The label shows the window total followed by an average per day.
                                ' For example, a total of 0.300 is shown as 0.300 with the unit
                                ' caption and 0.150 with the rate caption.
                                Me.lblET_2dayValue.Text = eT2day.ToString("N3") + " " + units + " | " + (eT2day / 2.0).ToString("N3") + " " + unitsRate
                            Catch ex As Exception
                                Me.lblET_2dayValue.Text = I18n.GetString("CTLC_NA_2149")
                            End Try
                        End Using
                        ' Progress reaches 75 after the two-day ET.
                        _ETDataworker.ReportProgress(75)

                        If (objConn.State = ConnectionState.Closed) Then objConn.Open()
                        yesterday = System.DateTime.Now.Date.AddSeconds(-1)
                        today = Now.Date()
                        If (isManualMode) Then
                            ' The seven-day window runs from 23:59:59 on D-8 to midnight on D, so
                            ' it holds days D-7 through D-1 plus one second of D-8, and today is
                            ' left out.
                            Query = "select sum(ET) as TotalET from ETDetailDataPoints where controllerid = @controllerId" &
                                                " and datemarker >= DATEADD (day , -7, @yesterday)" &
                                                " and datemarker < @today" &
                                                " and (ET <> 2.55)"
                        Else
                            Query = "select sum(ETAccumulation) as TotalET from ETRetrievalEvent where controllerid = @controllerId" &
                                    " and RetrievalTime >= DATEADD (day , -7, @yesterday)" &
                                    " and RetrievalTime < @today"

                        End If

                        Using et7daysCmd As New SqlCommand(Query, objConn)
                            et7daysCmd.Parameters.AddWithValue("@controllerId", stationController.ControllerID)
                            et7daysCmd.Parameters.AddWithValue("@yesterday", yesterday)
                            et7daysCmd.Parameters.AddWithValue("@today", today)
                            Dim et7dayObj As Object = et7daysCmd.ExecuteScalar
                            Try
                                Dim eT7day As Double = Convert.ToDouble(et7dayObj) * mUnit
                                ' The daily rate always divides by 7, however many days actually
                                ' have rows. For example, 0.700 recorded over only three days
                                ' still gives 0.100 per day.
                                Me.lblET_7dayValue.Text = eT7day.ToString("N3") + " " + units + " | " + (eT7day / 7.0).ToString("N3") + " " + unitsRate
                            Catch ex As Exception
                                Me.lblET_7dayValue.Text = I18n.GetString("CTLC_NA_2149")
                            End Try
                        End Using

                        If (isManualMode) Then
                            Query = "select sum(rain) as TotalRain from ETDetailDataPoints where controllerid = @controllerId" &
                                                " and datemarker >= DATEADD (day , -7, @yesterday)" &
                                                " and datemarker < @today" &
                                                " and (ET <> 2.55)" &
                                                " and (rain < 20)"
                        Else
                            Query = "select sum(rainAccumulation) as TotalRain from ETRetrievalEvent where controllerid = @controllerId" &
                                                " and RetrievalTime >= DATEADD (day , -7, @yesterday)" &
                                                " and RetrievalTime < @today"
                        End If
                        If (objConn.State = ConnectionState.Closed) Then objConn.Open()

                        ' Seven-day rain uses the same window and the same manual-mode filters as
                        ' yesterday's rain, and it is shown as a total and a per-day average in
                        ' the same format.
                        Using rain7CountCmd As New SqlCommand(Query, objConn)
                            rain7CountCmd.Parameters.AddWithValue("@controllerId", stationController.ControllerID)
                            rain7CountCmd.Parameters.AddWithValue("@yesterday", yesterday)
                            rain7CountCmd.Parameters.AddWithValue("@today", today)
                            Dim rainObj As Object = rain7CountCmd.ExecuteScalar
                            Try
                                Dim rain7Days As Double = Convert.ToDouble(rainObj) * mUnit
                                Me.lblRain7DayValue.Text = rain7Days.ToString("N3") + " " + units + " | " + (rain7Days / 7.0).ToString("N3") + " " + unitsRate
                            Catch ex As Exception
                                Me.lblRain7DayValue.Text = I18n.GetString("CTLC_NA_2149")
                            End Try
                        End Using
                        ' 100 is reported only when every query has run; an exception before this
                        ' point skips the remaining progress steps.
                        _ETDataworker.ReportProgress(100)
                    End Using
                End If
            End If
        Catch ex As Exception
            ' Catches errors outside the per-label Try blocks, such as a failed connection open or
            ' query execution. Labels already filled keep their new values, and the rest keep
            ' their old ones.
            _exceptionhdlr.HandleException(ex, True)
        End Try
    End Sub

#End Region

End Class
