' Wraps an array of custom names that stays Nothing until allocated.
Namespace AccCoreFramework
	Public Structure structCustomManualNames
        Public CustomName() As String
	End Structure
End Namespace
