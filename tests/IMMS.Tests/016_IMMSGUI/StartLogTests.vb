Imports System.IO
Imports Xunit

' The main form as the program's start creates it, before a database is open: its screens are
' built without logging an exception.
Public Class StartLogTests

    <Fact>
    Public Sub MainFormsScreensAreBuiltWithoutLoggingAnException()
        Dim log As String = Path.Combine(Application.StartupPath, "UnexpectedException.log")
        Dim before As Long = If(File.Exists(log), New FileInfo(log).Length, 0)
        Using main As New IMMSGUI.frmMainGUI
        End Using
        Dim logged As String = ""
        If File.Exists(log) Then
            Using r As New StreamReader(log)
                r.BaseStream.Seek(before, SeekOrigin.Begin)
                logged = r.ReadToEnd()
            End Using
        End If
        For Each screen As String In {"ctlOverviewCalendar", "ctlStationSettings", "ctlSiteGlobals", "ctlACCFlowSummaryReport", "ctlCommReportMonthView"}
            Assert.DoesNotContain("Module: " & screen, logged)
        Next
    End Sub

End Class
