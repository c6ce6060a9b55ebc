' Reports whether the current culture's long time pattern is 24-hour or 12-hour by testing its
' first character. An empty pattern reads as 12-hour, and a missing format info or an exception
' yields Nothing.
Imports L337Toolkit
Module EmulatorShared
	Public Function GetTimeFormatSetting() As String

		Try
			Dim objTimeFormatInfo As System.Globalization.DateTimeFormatInfo
			Dim chrTimeFormat As Char()
			objTimeFormatInfo = System.Globalization.DateTimeFormatInfo.CurrentInfo
			If Not objTimeFormatInfo Is Nothing Then
				chrTimeFormat = objTimeFormatInfo.LongTimePattern.ToCharArray
				If chrTimeFormat.GetUpperBound(0) < 0 Then
					Return "12 Hour"
				Else
					' Only an uppercase H counts as 24-hour. For example, "HH:mm:ss" returns "24
					' Hour", while "h:mm:ss tt" returns "12 Hour".
					If chrTimeFormat(0) = "H" Then
						Return "24 Hour"
					Else
						Return "12 Hour"
					End If
				End If
			End If
		Catch ex As Exception

		End Try
	End Function


End Module
