' The members of ctlOverviewCalendar that its pieces call and none of them holds.
Partial Class ctlOverviewCalendar

    ''' <summary>
    ''' The units the time-down report texts (SYNC_PROGRAM_698 to 703) are chosen by.
    ''' </summary>
    Private Enum EnumTimeDown
        DAY
        WEEK
        TWO_WEEKS
        MONTH
        SIX_MONTHS
        WEEK_DAYS
    End Enum

    ''' <summary>Set while UpdateDate moves the date pickers, so their handlers don't call it again.</summary>
    Private m_UpdatingDates As Boolean

    ''' <summary>
    ''' Sets the report range to the month of the given date (its first to its last day), as a click
    ''' on a month does.
    ''' </summary>
    Private Sub UpdateDate(ByVal monthDate As Date, ByVal initializing As Boolean, ByVal startGreaterThanEnd As Boolean)
        If m_UpdatingDates Then Exit Sub
        m_UpdatingDates = True
        Try
            ctlMonthControl_IWasClicked(monthDate, initializing, startGreaterThanEnd)
        Finally
            m_UpdatingDates = False
        End Try
    End Sub

    ''' <summary>Lays the day tiles out for the selected month.</summary>
    Private Sub InitializeCalendar()
        DateChange(0)
    End Sub

End Class
