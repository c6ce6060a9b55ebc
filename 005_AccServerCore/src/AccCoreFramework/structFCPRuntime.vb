' Pairs a Runtime with a Number whose kind IsSSG flags.
Namespace AccCoreFramework
	Public Structure structFCPRuntime
		Public Number As Integer
		Public IsSSG As Boolean
		Public Runtime As Integer
	End Structure
End Namespace
