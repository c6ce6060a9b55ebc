Imports System.Runtime.CompilerServices

''' <summary>
''' The Report button of frmComStatusWindow: shows the simple summary of the comm server's last
''' transmission report (command and failure count) in a message box.
''' </summary>
Public Module CommSummaryBox

    <Extension()> _
    Public Sub DisplayCommSummaryBox(ByVal srv As ICommServer)
        Dim rpt As CommTransmissionReport = srv.LastCommReport
        If rpt Is Nothing OrElse rpt.SimpleSummary Is Nothing Then Exit Sub
        With rpt.SimpleSummary
            MessageBox.Show("Command: " & .MainCommand & vbCrLf & "Failures: " & .TotalFailures, _
                            "Communication Summary", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End With
    End Sub

End Module
