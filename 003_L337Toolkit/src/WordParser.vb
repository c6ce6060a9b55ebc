' Splits a string into runs of word characters (regex \w+) for use in For Each, returning them one
' at a time as Object. The outer class only holds the text. Each GetEnumerator call hands the
' current text to a fresh enumerator, so changing Source affects later loops, not one already
' running.
Imports System.Text.RegularExpressions

Public Class WordParser
    Implements System.Collections.IEnumerable

    Public Sub New(ByVal sourceString As String)
        m_source = sourceString
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return New WordParserEnumerator(m_source)
    End Function

    Public Property Source() As String
        Get
            Return m_source
        End Get
        Set(ByVal Value As String)
            m_source = Value
        End Set
    End Property

    ' Private members
    Private m_source As String

    Public Class WordParserEnumerator
        Implements System.Collections.IEnumerator

        Public Sub New(ByVal sourceString As String)
            source = sourceString
            Reset()
        End Sub

        Private Sub Reset() Implements System.Collections.IEnumerator.Reset
            CharIndex = 0
        End Sub

        Private ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return CurrentWord
            End Get
        End Property

        Private Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Searching from CharIndex resumes just after the last word: in "ab, cd" the first
            ' match "ab" sets CharIndex to 2, the next finds "cd" at 4 and sets 6, and then no
            ' match ends the loop.
            Dim match As Match = re.Match(source, CharIndex)
            If Not match.Success Then
                Return False
            Else
                CurrentWord = match.Value
                CharIndex = match.Index + match.Length
                Return True
            End If
        End Function


        ' Private members
        Private source As String
        Private CharIndex As Integer
        Private CurrentWord As String
        Private re As New Regex("\w+")
    End Class
End Class
