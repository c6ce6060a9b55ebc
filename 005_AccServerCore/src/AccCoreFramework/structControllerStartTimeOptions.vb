' Groups the stack mode with the StackThreshold and SSGThreshold Byte values.
Namespace AccCoreFramework
	Public Structure structControllerStartTimeOptions
		Public StackMode As enumControllerMode
		Public StackThreshold As Byte
		Public SSGThreshold As Byte
	End Structure
End Namespace
