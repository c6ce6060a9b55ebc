' Carries only an ET day, held as a Byte from 0 to 255.
Namespace AccCoreFramework
	Public Structure structDeleteSystemEvents
		Public ET_Day As Byte
	End Structure
End Namespace
