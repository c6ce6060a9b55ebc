' Turns a run-together capitalized identifier into spaced words by putting a space before every
' uppercase letter except the first, then rejoining a few known acronyms that the split broke
' apart.
Imports Microsoft.VisualBasic.Collection
Imports Microsoft.VisualBasic.FileIO

Namespace AccCoreFramework
Public Class StringTools

    Public Shared Function InsertSpaceBeforeCaps(ByVal strVal As String) As String
        Try
            If Len(strVal) = 0 Then Return ""
            ' Starts as Nothing, which the & operator treats as empty, so the first append yields
            ' just that character.
            Dim strTemp As String
            Dim charVal As Char
            Dim intCount As Integer
            For Each charVal In strVal
                If System.Char.IsUpper(charVal) Then
                    intCount = intCount + 1
                    ' Only the first capital skips the space, so "SSGValue" becomes "S S G Value",
                    ' and the replacements below turn it into "SSG Value".
                    If intCount > 1 Then
                        strTemp = strTemp & " "
                    End If
                    strTemp = strTemp & CStr(charVal)
                Else
                    strTemp = strTemp & CStr(charVal)
                End If
            Next
            'Fix up some of the multicaps
            If InStr(strTemp, "S S G") > 0 Then
                strTemp = Replace(strTemp, "S S G", "SSG")
            End If
            If InStr(strTemp, "F C P") > 0 Then
                strTemp = Replace(strTemp, "F C P", "FCP")
            End If
            If InStr(strTemp, " I S ") > 0 Then
                strTemp = Replace(strTemp, " I S ", " is ")
            End If
            If InStr(strTemp, "R T C ") > 0 Then
                strTemp = Replace(strTemp, "R T C ", "RTC ")
            End If
            If InStr(strTemp, "E T ") > 0 Then
                strTemp = Replace(strTemp, "E T ", "ET ")
            End If
            Return strTemp
        Catch ex As Exception
        End Try

    End Function

End Class
End Namespace
