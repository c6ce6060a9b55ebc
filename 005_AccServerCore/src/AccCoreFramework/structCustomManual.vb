' Describes one named custom manual program, its cycle-soak option and its event data array.
Namespace AccCoreFramework
	<Serializable()> _
    Public Structure structCustomManual
		Public ProgramNo As Byte
		Public Name As String
        Public UseCycleSoak As Boolean
        Public EventData As EventData()
		Public SafeName As String
	End Structure
End Namespace
