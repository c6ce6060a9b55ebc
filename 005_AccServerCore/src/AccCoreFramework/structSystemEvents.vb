' Pairs an Integer Day with an array of event info records.
Namespace AccCoreFramework
	Public Structure structSystemEvents
		Public Day As Integer
        Public EventInfo() As structEventInfo
    End Structure

End Namespace
