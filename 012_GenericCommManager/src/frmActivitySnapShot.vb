' Displays one communication status snapshot in a read-only dialog. Assigning LastStatusSnapshot
' immediately calls Populate, which first resets the station list and nine value labels to the
' localized not-available text. For a controller snapshot it then fills the active stations,
' current flow, flow totals and controller header. The flow unit read from the snapshot's Parent
' drives both the multiplier passed to the totals and the factor applied to the current flow.
' GetActivityValue turns the raw "<N/A>" marker into localized text for every displayed value.
#Region " Imports "
Imports ControllerEmulation
Imports L337Toolkit
Imports System.Text
#End Region

Public Class frmActivitySnapShot
    Inherits System.Windows.Forms.Form

#Region "Declarations "
    ''' <summary>
    ''' Written only through LastStatusSnapshot, so the form's contents always reflect the last
    ''' value assigned there.
    ''' </summary>
    Private _lastStatusSnapShot As ComStatusSnapShotBase
    ''' <summary>
    ''' Populate and the OK handler pass every exception they catch to this handler.
    ''' </summary>
    Private _ex As New L337Toolkit.UnexpectedExceptionHandler("frmLastActivitySnapShot")
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New()
        '' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

#Region " Properties "
    Public Property LastStatusSnapshot() As ComStatusSnapShotBase
        Get
            Return _lastStatusSnapShot
        End Get
        Set(ByVal Value As ComStatusSnapShotBase)
            ' The field is stored before Populate runs because Populate reads the value back
            ' through the property. Assigning Nothing leaves the list empty and the nine value
            ' labels at not-available.
            Me._lastStatusSnapShot = Value
            Me.Populate()
        End Set
    End Property
#End Region

#Region " Methods "
    '------------------------------------------------------------------------
    Private Sub Populate()
        Try
            ' Captured once so the current-flow number is formatted with the thread's culture.
            Dim currentCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

            ' Cleared first so that assigning a snapshot more than once does not pile up rows.
            Me.lvwActiveStations.Items.Clear()
            Me.lblLastFlowValue.Text = I18n.GetString("CTLC_NA_2149")
            Me.lblTodayValue.Text = I18n.GetString("CTLC_NA_2149")
            Me.lblYesterdayValue.Text = I18n.GetString("CTLC_NA_2149")
            Me.lblThisMonthValue.Text = I18n.GetString("CTLC_NA_2149")
            Me.lblLastMonthValue.Text = I18n.GetString("CTLC_NA_2149")
            Me.lblThisWeekValue.Text = I18n.GetString("CTLC_NA_2149")
            Me.lblLastWeekValue.Text = I18n.GetString("CTLC_NA_2149")
            Me.lblThisYearValue.Text = I18n.GetString("CTLC_NA_2149")
            Me.lblLastYearValue.Text = I18n.GetString("CTLC_NA_2149")

            If Not Me.LastStatusSnapshot Is Nothing Then

                ' Only controller snapshots fill the list, flows and header. For other snapshot
                ' types only the last-communication time is updated.
                If TypeOf Me.LastStatusSnapshot Is ComStatusSnapShotForController Then

                    Dim controllerSnapshot As ComStatusSnapShotForController = CType(Me.LastStatusSnapshot, ComStatusSnapShotForController)
                    Dim activeItem As ActiveStationSSGItem
                    For Each activeItem In controllerSnapshot.ActiveList
                        Dim li As New ListViewItem(activeItem.Name)
                        li.SubItems.Add(activeItem.Mode)
                        Try
                            ' The remaining time is in seconds, so 3725 shows as 01:02:05.
                            ' TimeSpan.FromSeconds throws for values beyond its range, and the
                            ' catch puts localized text in that column instead.
                            li.SubItems.Add(TimeSpan.FromSeconds(activeItem.ItemTimeRemaining).ToString)
                        Catch ex As Exception
                            li.SubItems.Add(I18n.GetString("FRML_EXCEEDS_365"))
                        End Try
                        Me.lvwActiveStations.Items.Add(li)
                    Next

                    ' If Parent is Nothing or the lookup below fails, flowType keeps its default
                    ' zero value and smallMultiplier stays 1.0, so the totals are shown unscaled.
                    Dim flowType As FlowUnit_e
                    Dim smallMultiplier As Single = 1.0
                    If Not Me.LastStatusSnapshot.Parent Is Nothing Then

                        Try
                            ' A failed cast or lookup is swallowed here, which leaves the units
                            ' label as it was.
                            flowType = CType(Me.LastStatusSnapshot.Parent, ISystemDevice).GetFlowUnits

                            Select Case flowType
                                Case FlowUnit_e.Gallons
                                    Me.lblSysUnits.Text = UNITS_GPM
                                Case FlowUnit_e.Liters
                                    ' This multiplier is handed to every GetFormattedValue call
                                    ' below. In CubicMeters mode, a total of 1000 becomes
                                    ' 3.7854118.
                                    smallMultiplier = 3.785F
                                    Me.lblSysUnits.Text = UNITS_LPM
                                Case FlowUnit_e.CubicMeters
                                    smallMultiplier = 0.0037854118F
                                    Me.lblSysUnits.Text = UNITS_M3PH
                            End Select
                        Catch ex As Exception
                        End Try

                    End If

                    'Display the flow information
                    If IsNumeric(controllerSnapshot.LastCheckedCurrentFlow) Then
                        ' IsNumeric is checked first, so this conversion only sees values that can
                        ' be read as a number.
                        Dim currentFlow As Double = CType(controllerSnapshot.LastCheckedCurrentFlow, Double)
                        Select Case flowType
                            Case FlowUnit_e.Gallons
                            Case FlowUnit_e.Liters
                                ' Converts US gallons to litres, so 10 GPM shows as 37.85. This
                                ' factor and the one for CubicMeters must stay in step with
                                ' smallMultiplier above, or the rate and the totals will disagree.
                                currentFlow *= 3.785
                            Case FlowUnit_e.CubicMeters
                                ' For example, 1000 gallons per minute becomes 3.785411784 here.
                                currentFlow *= 0.003785411784
                        End Select
                        ' The "N" format adds group separators and the culture's default decimals,
                        ' so in en-US 1234.5 shows as "1,234.50".
                        Me.lblLastFlowValue.Text = GetActivityValue(currentFlow.ToString("N", currentCulture))
                    Else
                        ' A non-numeric value is passed through unconverted, so the "<N/A>" marker
                        ' becomes the localized text.
                        Me.lblLastFlowValue.Text = GetActivityValue(controllerSnapshot.LastCheckedCurrentFlow)
                    End If

                    Me.lblTodayValue.Text = GetActivityValue(controllerSnapshot.LastFlowSummary.GetFormattedValue(ControllerFlowSummaryType_e.Today, smallMultiplier))
                    Me.lblYesterdayValue.Text = GetActivityValue(controllerSnapshot.LastFlowSummary.GetFormattedValue(ControllerFlowSummaryType_e.Yesterday, smallMultiplier))
                    Me.lblThisMonthValue.Text = GetActivityValue(controllerSnapshot.LastFlowSummary.GetFormattedValue(ControllerFlowSummaryType_e.MonthToDate, smallMultiplier))
                    Me.lblLastMonthValue.Text = GetActivityValue(controllerSnapshot.LastFlowSummary.GetFormattedValue(ControllerFlowSummaryType_e.LastMonth, smallMultiplier))
                    Me.lblThisWeekValue.Text = GetActivityValue(controllerSnapshot.LastFlowSummary.GetFormattedValue(ControllerFlowSummaryType_e.WeekToDate, smallMultiplier))
                    Me.lblLastWeekValue.Text = GetActivityValue(controllerSnapshot.LastFlowSummary.GetFormattedValue(ControllerFlowSummaryType_e.LastWeek, smallMultiplier))
                    Me.lblThisYearValue.Text = GetActivityValue(controllerSnapshot.LastFlowSummary.GetFormattedValue(ControllerFlowSummaryType_e.YearToDate, smallMultiplier))
                    Me.lblLastYearValue.Text = GetActivityValue(controllerSnapshot.LastFlowSummary.GetFormattedValue(ControllerFlowSummaryType_e.LastYear, smallMultiplier))

                    'Update the selected controller text
                    If Not Me.LastStatusSnapshot.Parent Is Nothing Then
                        ' The header is the localized prefix followed directly by the parent's
                        ' ToString text.
                        Me.lblSelectedControllerHeader.Text = I18n.GetString("CTLR_SELECTE_1630") & Me.LastStatusSnapshot.Parent.ToString
                    End If

                ElseIf TypeOf Me.LastStatusSnapshot Is ComStatusSnapShotForSite Then
                ElseIf TypeOf Me.LastStatusSnapshot Is ComStatusSnapShotForSystem Then
                    Dim systemSnapshot As ComStatusSnapShotForSystem = CType(Me.LastStatusSnapshot, ComStatusSnapShotForSystem)
                End If
                'Update the time of last fetch
                Me.lblTimeTakenValue.Text = GetActivityValue(Me.LastStatusSnapshot.LastCommTime)
            End If

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    '------------------------------------------------------------------------
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Me.Close()

        Catch ex As Exception
            _ex.HandleException(ex, True)
        End Try
    End Sub

    '------------------------------------------------------------------------
    Private Function GetActivityValue(ByVal strActivty As Object) As String
        ' Only the exact "<N/A>" marker is replaced. Any other value is converted to String with
        ' CType, so numbers and dates use their default conversion.
        If "<N/A>" = strActivty Then Return I18n.GetString("CTLC_NA_2149")
        Return CType(strActivty, String)
    End Function
#End Region

End Class
