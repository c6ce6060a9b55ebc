Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports Xunit

' What a controller sync reads from the ACC controller stand-in, saved to the database on the SQL
' Server stand-in as the program saves the synchronised controller.
<Collection("IMSCore database")>
Public Class SyncFlowHistoryTests

    Private ReadOnly _j As DbJobs

    Public Sub New(ByVal j As DbJobs)
        _j = j
    End Sub

    <Fact>
    Public Sub FlowTotalsReadByASyncAreStoredUnderTheDayOfTheSync()
        Dim ctlr As ACCController = Nothing
        Using standIn As New AccControllerStandIn()
            Assert.Equal(CommActionResult_e.Success, ACCComManagerTests.Run(CommActionType_e.ControllerSynch, Nothing, standIn.Port, ctlr, New List(Of CommFailureItem)))
        End Using
        ctlr.ControllerID = 81
        ctlr.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
        Using cn = _j.Use(_j.DbName)
            ctlr.WriteToDB(cn)
        End Using
        Assert.Equal(1, CInt(_j.Scalar(_j.DbName, "SELECT COUNT(*) FROM ACCControllerLevelFlowHistories WHERE ControllerID = 81 AND CommDate = '" & Today.ToString("yyyy-MM-dd") & "'")))
    End Sub
End Class
