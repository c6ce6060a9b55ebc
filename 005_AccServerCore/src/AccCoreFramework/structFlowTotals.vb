' Groups a category, an index, an array of flow detail totals, station and SSG counts, and the
' communication date and time.
Namespace AccCoreFramework
	<Serializable()> _
	Public Structure structFlowTotals
		Public Category As enumFlowCategory
		Public Index As Byte
		Public Flow() As structFlowDetail
		Public StationCount As Int32
		Public SSGCount As Int32
		Public CommDate As Date
        Public CommTime As Date
    End Structure
End Namespace
