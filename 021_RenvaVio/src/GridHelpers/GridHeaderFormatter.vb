Imports RenvaVio
Namespace Global.GridHelpers
    Friend Class GridHeaderFormatter

        'Replaces underscores in the column captions of the first band with spaces
        Public Shared Sub ReplaceUnderscoresInCaptions(ByRef grid As Infragistics.Win.UltraWinGrid.UltraGrid)
            Dim i As Integer
            Try
                ' Only the first band changes, so "Next_Water_Date" becomes "Next Water Date". Any
                ' error silently stops the loop.
                For i = 0 To grid.DisplayLayout.Bands(0).Columns.Count - 1
                    grid.DisplayLayout.Bands(0).Columns(i).Header.Caption = grid.DisplayLayout.Bands(0).Columns(i).Header.Caption.Replace("_", " ")
                Next
            Catch ex As Exception
            End Try
        End Sub

    End Class
End Namespace
