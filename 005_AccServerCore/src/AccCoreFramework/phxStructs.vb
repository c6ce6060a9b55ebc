' Defines value types for program names, per-program sensor actions, station blocks, station event
' log entries, stop-station lists, system events and version data. Several wrap an array of
' another type from this group, such as program names in phxStructProgramNames and module records
' in phxStructVersion. Those array fields stay Nothing until a caller allocates them, and copying
' the outer structure shares the same array.
Namespace AccCoreFramework
	Public Structure phxStructProgName
		Public ProgNo As Integer
		Public ProgName As String
		Public SafeName As String
	End Structure

	<Serializable()> _
	Public Structure phxStructProgramNames
		''' <summary>
		''' As a Byte, it can state at most 255 names, and nothing here ties it to the length of
		''' ProgNames.
		''' </summary>
		Public Count As Byte
		Public ProgNames() As phxStructProgName
	End Structure

	Public Structure phxStructSensorAction
        Public ProgramNumber As Byte
		Public Sensor1_Action As enumPHXSensorOperation
		Public Sensor2_Action As enumPHXSensorOperation
		Public Sensor3_Action As enumPHXSensorOperation
		Public Sensor4_Action As enumPHXSensorOperation
	End Structure

	Public Structure phxStructSensorOperation
        Public SensorAction() As phxStructSensorAction
	End Structure

	Public Structure phxStructSingleBlock
		Public BlockID As Byte
		Public Name As String
		''' <summary>
		''' The ten station slots are separate Int32 fields rather than an array, so a block always
		''' has exactly ten and copies them by value.
		''' </summary>
		Public Station1 As Int32
		Public Station2 As Int32
		Public Station3 As Int32
		Public Station4 As Int32
		Public Station5 As Int32
		Public Station6 As Int32
		Public Station7 As Int32
		Public Station8 As Int32
		Public Station9 As Int32
		Public Station10 As Int32
		Public SafeName As String
	End Structure

	Public Structure phxStructStationEventLog
		Public EventDate As Date
		Public Description As enumStationEventLog
		Public Station As Byte
		Public RunTime As Integer
		Public ProgramNo As Byte
		Public ModeID As enumModeID
		Public BlockNo As Integer
		Public IsValid As Boolean
		Public InvalidFields As InvalidStationLogFields
	End Structure

	Public Structure phxStructStationInfo
		Public StationNo As Int32
		Public Mode As enumStationMode
	End Structure

	Public Structure phxStructStopStations
		Public ET_Day As Byte
        Public StationInfo() As phxStructStationInfo
	End Structure

	Public Structure phxStructSystemEvents
		Public Day As Integer
        Public EventInfo() As phxStructEventInfo
	End Structure

    Public Structure phxStructVersion
        Public FirmwareVersion As Int16
        Public EngineeringRevision As Byte
        Public Model As Byte
        Public HVerH As Byte
        Public HVerL As Byte
        Public HEng As Byte
        Public ModuleInfo() As phxStructModuleInfo
    End Structure
End Namespace
