Imports ControllerEmulation.SharedLib
Imports GenericCommManager.mdlDeclarations
Imports IMSCore.CoreFramework
Imports Xunit

' A controller's Flow Detail retrieve as the flow report sends it (its ACCDetailFlowArguments), to
' the ACC controller stand-in; the points go to the database on the SQL Server stand-in.
<Collection("IMSCore database")>
Public Class FlowDetailRetrieveTests

    Private ReadOnly _j As DbJobs

    Public Sub New(ByVal j As DbJobs)
        _j = j
    End Sub

    <Fact>
    Public Sub FlowDetailReadsAndStoresTheSingleDayPicked()
        Dim day As Date = Today.AddDays(-2)
        Dim ctlr As ACCController = Nothing
        Dim standIn As New AccControllerStandIn()
        _j.Use(_j.DbName).Dispose()
        Using standIn
            Assert.Equal(CommActionResult_e.Success, ACCComManagerTests.Run(CommActionType_e.AccDetailFlow, New ACCDetailFlowArguments With {.NumberOfDays = 1, .SingleDate = day}, standIn.Port, ctlr, New List(Of CommFailureItem)))
        End Using
        ' the days asked for (7B: day, month, year low byte first)
        Dim asked As Date() = standIn.Requests.Where(Function(r) r(0) = &H7B).Select(Function(r) New Date(r(3) + 256 * r(4), r(2), r(1))).Distinct().ToArray()
        Assert.Equal({day}, asked)
        Using cn = _j.Use(_j.DbName)
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand("SELECT COUNT(*) FROM ACCFlowDetailPoints WHERE ControllerID = @ControllerID AND ReportDate = @ReportDate", cn)
            cmd.Parameters.AddWithValue("@ControllerID", ctlr.ControllerID)
            cmd.Parameters.AddWithValue("@ReportDate", day)
            Assert.True(CInt(cmd.ExecuteScalar()) >= 1440)
        End Using
    End Sub
End Class
