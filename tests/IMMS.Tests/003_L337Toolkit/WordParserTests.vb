Imports L337Toolkit
Imports Xunit

Public Class WordParserTests
    <Fact>
    Public Sub SplitsSourceIntoRegexWords()
        Dim words As New List(Of String)
        For Each w As String In New WordParser("a-b c_1")
            words.Add(w)
        Next
        ' The hyphen and the space split words, while the underscore and the digit stay inside
        ' "c_1".
        Assert.Equal(New String() {"a", "b", "c_1"}, words.ToArray())
    End Sub
End Class
