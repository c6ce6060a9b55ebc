Imports L337Toolkit

Public Class ctlVerificationGanttContainer

    Private m_objUnexpectedExceptionHandler As New UnexpectedExceptionHandler("ctlVerificationGanttContainer")

    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Try
            ' The scroll value is the top row index.
            CtlVerificationGantt1.ActiveRowIndex = VScrollBar1.Value
            CtlVerificationGantt1.Refresh()
        Catch ex As Exception
            'Use handler to display error message and log error to error log file
            m_objUnexpectedExceptionHandler.HandleException(ex, True)

        End Try
    End Sub
    Private Sub SetScrollBar(ByVal sender As Object, ByVal maxRows As Integer)
        Try
            ' With LargeChange 5 the highest reachable value is Maximum minus 4; for 18 rows that
            ' is 15.
            VScrollBar1.Maximum = maxRows + 1
        Catch ex As Exception
            'Use handler to display error message and log error to error log file
            m_objUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    Dim m_sysDev As Object
    Dim NumDays As Integer
    Dim m_iDay As Integer
    Dim m_currDate As Date
    Dim startdate As Date

    Public Sub PopulateDatabase(ByVal sysDev As Object, ByVal iDay As Integer, selCtlrs As System.Collections.ICollection, ByVal totVerifyDays As Integer, ByVal currDate As Date, ByVal stDate As Date)

        Try
            m_sysDev = sysDev
            NumDays = totVerifyDays
            m_iDay = iDay
            m_currDate = currDate
            startdate = stDate
            lblCurrentDate.Text = stDate.ToLongDateString
            HScrollBar1.Minimum = 1
            ' LargeChange is 1, so the value can reach Maximum and the last day stays reachable.
            HScrollBar1.Maximum = totVerifyDays
            CtlVerificationGantt1.PopulateDatabase(sysDev, iDay, startdate, NumDays)
            Me.Refresh()
        Catch ex As Exception
            'Use handler to display error message and log error to error log file
            m_objUnexpectedExceptionHandler.HandleException(ex, False)
        End Try


    End Sub

    Private Sub HScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        Try
            ' The bar runs from 1 to the number of checked days, so value 1 is the start date;
            ' value 3 shows the start date plus two days.
            Dim iVal As Integer = HScrollBar1.Value
            Dim newDate As Date
            'This is for doing the scrollbar in the days.
            newDate = startdate.AddDays(iVal - 1)
            lblCurrentDate.Text = newDate.ToLongDateString


            ' The scroll value becomes the day index, replacing the day first passed to
            ' PopulateDatabase.
            CtlVerificationGantt1.PopulateDatabase(m_sysDev, iVal, startdate, NumDays)
        Catch ex As Exception
            'Use handler to display error message and log error to error log file
            m_objUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub
End Class
