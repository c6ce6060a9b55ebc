' Holds the flow points for one date, and Records is not tied to the array length.
Namespace AccCoreFramework
	Public Structure structFlowDataPoints
		Public FlowDate As Date
		Public Records As Integer
        Public FlowPoints() As Int32
    End Structure

End Namespace
