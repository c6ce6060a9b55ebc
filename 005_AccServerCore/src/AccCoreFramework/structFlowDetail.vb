' Holds eight Single flow totals for the current and previous day, week, month and year, and is
' marked Serializable.
Namespace AccCoreFramework
	<Serializable()> _
    Public Structure structFlowDetail
        Public Today As Single
		Public Yesterday As Single
		Public ThisWeek As Single
		Public LastWeek As Single
		Public ThisMonth As Single
		Public LastMonth As Single
		Public ThisYear As Single
        Public LastYear As Single
	End Structure
End Namespace
