' Holds four free-text contact lines, each Nothing until assigned.
Namespace AccCoreFramework
	Public Structure structContactInformation
		Public Line1 As String
		Public Line2 As String
		Public Line3 As String
		Public Line4 As String
	End Structure
End Namespace
