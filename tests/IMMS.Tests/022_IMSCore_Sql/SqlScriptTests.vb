Imports System.Collections
Imports System.IO
Imports System.Resources
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports Xunit

' IMSCore's T-SQL resources, cut into batches the way DBCreation and SQLVersionUpdate cut them
' (Split on "GO", then Trim), each parsed as SQL Server 2005 T-SQL.
Public Class SqlScriptTests

    ''' <summary>
    ''' Reads the string resources of the assembly that holds DBCreation.
    ''' </summary>
    Private Shared ReadOnly Res As New ResourceManager("IMSCore.Resources", GetType(Global.IMSCore.DBCreation).Assembly)

    Private Shared Function Errors(ByVal name As String) As List(Of String)
        Dim found As New List(Of String)
        ' Splitting cuts at every uppercase "GO", not only at separator lines. RemoveEmptyEntries
        ' drops only zero-length pieces, so whitespace-only pieces reach the check below.
        For Each piece As String In Res.GetString(name).Split(New String() {"GO"}, StringSplitOptions.RemoveEmptyEntries)
            Dim batch As String = Trim(piece)
            ' A piece that trims to nothing is recorded as an error rather than parsed.
            If batch.Length = 0 Then found.Add(name & ": empty batch") : Continue For
            Dim errs As IList(Of ParseError) = Nothing
            ' TSql90Parser is the SQL Server 2005 grammar, and True turns quoted identifiers on.
            ' Parse fills errs with one entry per syntax error.
            Call New TSql90Parser(True).Parse(New StringReader(batch), errs)
            For Each e As ParseError In errs
                found.Add(name & " line " & e.Line & ": " & e.Message)
            Next
        Next
        Return found
    End Function

    <Fact>
    Public Sub SchemaScriptCutsIntoBatchesSqlServerRuns()
        Dim script As String = Res.GetString("CreateTablesProcedures")
        Assert.Empty(Errors("CreateTablesProcedures"))
        ' GetNextID reads the highest key of these tables when a database is opened.
        For Each t As String In {"Systems", "Controllers", "Locations", "OffDates", "Notes", "Events", "Alarms", "NonWaterWindows",
                                 "Programs", "Stations", "RunTimes", "StartTimes", "SSGs", "CustomManuals", "CustomManualEvents",
                                 "ACCNonWaterWindows", "RunTimesSSGs", "ACCSensors", "ACCSensorResponses", "SSGMembers",
                                 "FlowMeters", "Maps", "ACCFlowTotals"}
            ' Each table's CREATE TABLE must appear with the exact [dbo].[name] spelling.
            Assert.Contains("CREATE TABLE [dbo].[" & t & "]", script)
        Next
    End Sub

    <Fact>
    Public Sub EveryUpgradeScriptCutsIntoBatchesSqlServerRuns()
        Dim found As New List(Of String)
        Dim count As Integer
        ' Every string resource except the schema script counts as an upgrade script. Non-string
        ' resources are skipped.
        For Each entry As DictionaryEntry In Res.GetResourceSet(Globalization.CultureInfo.InvariantCulture, True, True)
            If TypeOf entry.Value Is String AndAlso CStr(entry.Key) <> "CreateTablesProcedures" Then
                found.AddRange(Errors(CStr(entry.Key)))
                count += 1
            End If
        Next
        Assert.Empty(found)
        ' Requiring more than 90 scripts keeps an empty or wrongly loaded resource set from
        ' passing Assert.Empty with nothing checked.
        Assert.True(count > 90, "upgrade scripts found: " & count)
    End Sub

End Class
