' Represents one start-time entry of a program: a time string or the "OFF" marker, an ID, a local
' ID and its parent program. Assigning StartTime normalizes the value and marks the entry Modified
' while SharedLib.LoadStatusManager.IsLoading is False. DataStatus changes are filtered by
' IsValidDSChange, and the New, Modified and Deleted states are pushed up to the parent through
' SetDataStatus. CompareTo sorts entries by time of day, puts entries that are off last, and
' breaks ties by local ID. Clone copies members by reflection.
#Region  " Imports " 

Imports System.Data.SqlClient
Imports System.Reflection
Imports SharedLib
Imports L337Toolkit
#End Region

<Serializable()> Public Class StartTime
	Implements System.IComparable, IStartTime, SharedLib.IDataObject, System.ICloneable

	Protected m_lngID As Integer
	''' <summary>
	''' "OFF" marks an entry with no start, and IsOff treats any string that is not a date the same
	''' way.
	''' </summary>
	Protected m_strStart As String = "OFF"
	Protected m_strEventStart As String = "OFF"
	Protected m_strLocalID As String
	Protected m_blnModified As Boolean
	''' <summary>
	''' A fresh object begins as New, and IsValidDSChange only lets New move to Loaded or Deleted.
	''' </summary>
	Protected m_enumDataStatus As DataStatus_e = DataStatus_e.[New]

	Protected m_objProgram As ControllerEmulation.IProgram
	''' <summary>
	''' This instance is shared by all StartTime objects and exposed through MainDBStatus. The
	''' loading checks below read the shared LoadStatusManager.IsLoading on the type instead.
	''' </summary>
	Private Shared m_LoadStatus As SharedLib.LoadStatusManager = New LoadStatusManager

	Public Shared Property MainDBStatus() As LoadStatusManager
		Get
			Return m_LoadStatus
		End Get
		Set(ByVal Value As LoadStatusManager)
			m_LoadStatus = Value
		End Set
	End Property


	''' <summary>
	''' Creates an instance of the runtime type through its parameterless constructor. It then
	''' copies public fields, followed by public properties, pairing each source member with the
	''' copy's member at the same index, which works because both arrays come from the same type.
	''' GetFields() returns public fields only, so the protected m_ fields are reached through
	''' property setters, and those setters' side effects (StartTime normalization and status
	''' marking) apply to the copy.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Try

			Dim objNew As Object
			Dim i As Integer
			objNew = Activator.CreateInstance(Me.GetType)
			Dim pi As PropertyInfo
			Dim fi As FieldInfo
			Dim ado As System.ICloneable
			Dim pis() As PropertyInfo
			Dim fis() As FieldInfo
			i = 0
			fis = objNew.GetType.GetFields()
			For Each fi In Me.GetType.GetFields()
				' When the field's declared type implements ICloneable, the value is cloned;
				' otherwise the value itself is assigned to the copy.
				Dim impliedClone As System.Type = fi.FieldType.GetInterface("ICloneable", True)
				If Not ((impliedClone) Is Nothing) Then

					ado = CType(fi.GetValue(Me), ICloneable)
					Try
						fis(i).SetValue(objNew, ado.Clone)
					Catch ex As Exception
						Dim m_objUnEx As New UnexpectedExceptionHandler("IMMSSystem")
						m_objUnEx.HandleException(ex, True)
					End Try
				Else
					Try
						fis(i).SetValue(objNew, fi.GetValue(Me))
					Catch ex As Exception
						Dim m_objUnEx As New UnexpectedExceptionHandler("IMMSSystem")
						m_objUnEx.HandleException(ex, True)
					End Try

				End If
				Dim impliedEnumerable As System.Type = fi.FieldType.GetInterface("IEnumerable", True)
				If Not (impliedEnumerable Is Nothing) Then

					' For list fields, each cloneable element of the source replaces the element
					' at the same position in the copy's list. cloneCount advances for every
					' element to keep the positions aligned. For example, with [a cloneable, b
					' not, c cloneable], positions 0 and 2 are replaced and b stays shared.
					Dim enumerable As System.Collections.IEnumerable = CType(fi.GetValue(Me), System.Collections.IEnumerable)

					'Let's check to see if the corresponding fieldInfo
					'is a list or a dictionary, and handle each
					'case respectively
					Dim listForClone As System.Type = fis(i).FieldType.GetInterface("IList", True)

					Dim dictionaryForClone As System.Type = fis(i).FieldType.GetInterface("IDictionary", True)

					Dim cloneCount As Integer = 0

					If Not (listForClone Is Nothing) Then

						'This is a list
						Dim list As System.Collections.IList = CType(fis(i).GetValue(objNew), System.Collections.IList)

						'This is  IENumberable value
						Dim v As Object

						'Because I don't know the type beforehand (do I?) I have to
						'use the generic "Object" here.  Just to note, I'm declaring 'v' out of
						'the loop because I want to avoid all the allocations (and
						'de-allocations) from within the loop.  Your call.
						For Each v In enumerable

							'Check to see if this value supports
							'ICloneable
							impliedClone = v.GetType.GetInterface("ICloneable", True)


							'If So, then clone the Objects in the IEnumerable list
							If Not (impliedClone Is Nothing) Then
								ado = CType(v, ICloneable)
								list.Item(cloneCount) = ado.Clone
							End If
							cloneCount += 1
						Next v
					ElseIf Not (dictionaryForClone Is Nothing) Then
						'This is a dictionary
						Dim dictionary As System.Collections.IDictionary = CType(fis(i).GetValue(objNew), System.Collections.IDictionary)
						cloneCount = 0
						' For dictionaries, each cloneable value is cloned and stored under the
						' same key, and the keys are left unchanged.
						For Each de As System.Collections.DictionaryEntry In enumerable
							impliedClone = de.Value.GetType.GetInterface("ICloneable", True)
							'If So, then clone the Objects in the IEnumerable list
							If Not (impliedClone Is Nothing) Then
								ado = CType(de.Value, ICloneable)
								dictionary.Item(de.Key) = ado.Clone
							End If
							cloneCount += 1
						Next
					End If
				End If
				i += 1
			Next
			Try
				pis = objNew.GetType.GetProperties
				i = 0


				For Each pi In Me.GetType.GetProperties()
					' The default indexer, Item, is skipped because it needs index arguments that
					' GetValue(Me, Nothing) does not supply.
					If pi.Name <> "Item" Then
						Dim impliedClone As System.Type = pi.PropertyType.GetInterface("ICloneable", True)
						If Not ((impliedClone) Is Nothing) Then
							ado = CType(pi.GetValue(Me, Nothing), ICloneable)
							' A read-only property is not assigned, but the enumerable pass below
							' still runs on whatever collection the copy's getter returns.
							If pi.CanWrite Then
								Try
									pis(i).SetValue(objNew, ado.Clone, Nothing)
								Catch ex As Exception
									Dim m_objUnEx As New UnexpectedExceptionHandler("IMMSSystem")
									m_objUnEx.HandleException(ex, True)
								End Try
							End If

						Else
							If pi.CanWrite Then
								Try
									pis(i).SetValue(objNew, pi.GetValue(Me, Nothing), Nothing)
								Catch ex As Exception
									Dim m_objUnEx As New UnexpectedExceptionHandler("IMMSSystem")
									m_objUnEx.HandleException(ex, True)
								End Try
							End If

						End If
						Dim impliedEnumerable As System.Type = pi.PropertyType.GetInterface("IEnumerable", True)

						If Not (impliedEnumerable Is Nothing) Then
							'Implements IEnumerable



							Dim enumerable As System.Collections.IEnumerable = CType(pi.GetValue(Me, Nothing), System.Collections.IEnumerable)
							'Let's check to see if the corresponding propertyInfo
							'is a list or a dictionary, and handle each
							'case respectively
							Dim listForClone As System.Type = pis(i).PropertyType.GetInterface("IList", True)

							Dim dictionaryForClone As System.Type = pis(i).PropertyType.GetInterface("IDictionary", True)

							Dim cloneCount As Integer = 0

							If Not (listForClone Is Nothing) Then
								'This is a list
								Dim list As System.Collections.IList = CType(pis(i).GetValue(objNew, Nothing), System.Collections.IList)
								'This is  IENumberable value
								Dim v As Object
								'Because I don't know the type beforehand, I have to
								'use the generic "Object" here.  Just to note, I'm declaring 'v' out of
								'the loop because I want to avoid all the allocations (and
								'de-allocations) from within the loop.  Your call.
								For Each v In enumerable
									'Check to see if this value supports
									'ICloneable
									impliedClone = v.GetType.GetInterface("ICloneable", True)


									'If So, then clone the Objects in the IEnumerable list
									If Not (impliedClone Is Nothing) Then
										ado = CType(v, ICloneable)
										list.Item(cloneCount) = ado.Clone
									End If
									cloneCount += 1
								Next v

							ElseIf Not (dictionaryForClone Is Nothing) Then
								'This is a dictionary
								Dim dictionary As System.Collections.IDictionary = CType(pis(i).GetValue(objNew, Nothing), System.Collections.IDictionary)
								cloneCount = 0

								For Each de As System.Collections.DictionaryEntry In enumerable
									impliedClone = de.Value.GetType.GetInterface("ICloneable", True)
									'If So, then clone the Objects in the IEnumerable list
									If Not (impliedClone Is Nothing) Then
										ado = CType(de.Value, ICloneable)
										dictionary.Item(de.Key) = ado.Clone
									End If
									cloneCount += 1
								Next
							End If
						End If
					End If
					i += 1
				Next
			Catch ex As Exception
				Dim m_objUnEx As New UnexpectedExceptionHandler("IMMSSystem")
				m_objUnEx.HandleException(ex, True)
			End Try
			' If an exception reaches the outer Catch, for example when no parameterless
			' constructor exists, the function returns Nothing.
			Return objNew
		Catch ex As Exception

		End Try
	End Function


	Public Property Modified() As Boolean
		Get
			Return Me.m_blnModified
		End Get

		Set(ByVal Value As Boolean)
			Me.m_blnModified = Value
			' DataStatus becomes Modified whatever value is assigned, but only outside loading and
			' only if IsValidDSChange allows it, so an entry that is New stays New.
			If SharedLib.LoadStatusManager.IsLoading = False Then
				Me.DataStatus = DataStatus_e.Modified
			End If
		End Set
	End Property

	Public Overridable Function IsOff() As Boolean Implements IStartTime.IsOff
		Try
			' An empty start is reset to "OFF" before the test. "OFF" then gives True, while "7:30
			' AM" gives False.
			If Len(Me.StartTime) = 0 Then
				Me.m_strStart = "OFF"
			End If



			If Not (IsDate(Me.m_strStart)) Then
				Return True
			Else
				Return False
			End If
		Catch

		End Try
	End Function

	Public Property ID() As Integer Implements IStartTime.ID
		Get
			Return Me.m_lngID
		End Get
		Set(ByVal Value As Integer)
			Me.m_lngID = Value
		End Set
	End Property

	Public Property EmulatedStart() As String Implements IStartTime.EmulatedStart
		Get
			Return Me.m_strEventStart
		End Get
		Set(ByVal Value As String)
			Me.m_strEventStart = Value
		End Set
	End Property

	Public Overridable Property StartTime() As String Implements IStartTime.StartTime
		Get
			Return Me.m_strStart
		End Get
		Set(ByVal Value As String)
			Try
				' Empty or non-date input is stored as "OFF". Valid input is reformatted through
				' ToShortTimeString; for example, "19:05:30" becomes "7:05 PM" under en-US. The
				' Finally block runs even after Exit Property, so every assignment made outside
				' loading marks this entry and its parent Modified.
				If Len(Value) = 0 Then
					Me.m_strStart = "OFF"
					Exit Property
				End If
				If Not (IsDate(Value)) Then
					Me.m_strStart = "OFF"
					Exit Property
				End If
				Dim strTestVal As String
				Try
					strTestVal = CDate(Value).ToShortTimeString
					Me.m_strStart = strTestVal
				Catch e As InvalidCastException
					Me.m_strStart = "OFF"
				Catch ex As Exception
					Me.m_strStart = "OFF"
				End Try


			Finally
				If SharedLib.LoadStatusManager.IsLoading = False Then
					Me.DataStatus = DataStatus_e.Modified
					If Not Me.ParentProgram Is Nothing Then
						Me.ParentProgram.SetDataStatus(DataStatus_e.Modified)
					End If
				End If
			End Try
		End Set
	End Property

	Public Property LocalID() As Integer Implements IStartTime.LocalID
		Get
			' The local ID is stored as a string and converted back to Integer on each read.
			Return CType(Me.m_strLocalID, Integer)
		End Get
		Set(ByVal Value As Integer)
			Me.m_strLocalID = Value
		End Set
	End Property

	Public Property ParentProgram() As ControllerEmulation.IProgram
		Get
			Return Me.m_objProgram
		End Get
		Set(ByVal Value As ControllerEmulation.IProgram)
			Me.m_objProgram = Value
		End Set
	End Property

	Public Sub New()
	End Sub

	''' <summary>
	''' This constructor stores start directly, bypassing the StartTime setter's validation,
	''' reformatting and status marking, so DataStatus stays New.
	''' </summary>
	Public Sub New(ByVal start As String, ByVal id As Integer, ByVal ilocID As Integer, ByVal prog As ControllerEmulation.IProgram)
		MyBase.New()
		Me.m_objProgram = prog
		Me.m_strStart = start
		Me.m_lngID = id
		Me.m_strLocalID = ilocID

	End Sub


	''' <summary>
	''' The result is -1 for anything that is not a StartTime. Two entries that are off compare by
	''' LocalID difference, and an entry that is off sorts after one that is on. Two entries that
	''' are on compare by time of day, with equal times falling back to LocalID. For example, two
	''' entries at "8:00 AM" with local IDs 3 and 1 give 2, so the first sorts after the second.
	''' </summary>
	Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
		Try
			If TypeOf obj Is StartTime Then
				If obj Is Nothing Then Return -1

				Dim obj2 As StartTime = CType(obj, StartTime)
				If Me.IsOff() Then
					If obj2.IsOff Then
						'0 between - compare local IDs
						Return Me.LocalID - obj2.LocalID
					Else
						'1 after
						Return 1
					End If
				Else
					If obj2.IsOff Then
						'-1 before
						Return -1
					End If
				End If
				Dim myDate As System.DateTime
				Dim otherDate As System.DateTime

				Try
					' TimeValue drops the date part, so only the time of day is compared. If
					' parsing throws, both variables keep the Date default.
					myDate = DateAndTime.TimeValue(CDate(Me.StartTime))
					otherDate = DateAndTime.TimeValue(CDate(obj2.StartTime))
				Catch ex As Exception

				End Try


				If Date.Compare(myDate, otherDate) < 0 Then
					Return -1
				ElseIf Date.Compare(myDate, otherDate) = 0 Then
					Return Me.LocalID - obj2.LocalID
				Else
					Return 1
				End If
			Else
				Return -1
			End If
		Catch ex As Exception
		End Try

	End Function

	''' <summary>
	''' The result is -1 when no parent program is set.
	''' </summary>
	Public ReadOnly Property ProgramIndex() As Integer Implements IStartTime.ProgramIndex
		Get
			If Not (Me.ParentProgram Is Nothing) Then
				Return Me.ParentProgram.ProgramIndex

			End If
			Return -1
		End Get

	End Property

	Public Property DataStatus() As SharedLib.DataStatus_e Implements SharedLib.IDataObject.DataStatus
		Get
			Return Me.m_enumDataStatus
		End Get
		Set(ByVal Value As SharedLib.DataStatus_e)

			' A change is kept only when IsValidDSChange approves it. New, Modified and Deleted
			' are forwarded to the parent, but Loaded and NotLoaded are not.
			If IsValidDSChange(m_enumDataStatus, Value) Then
				Me.m_enumDataStatus = Value
				Select Case Me.m_enumDataStatus
					Case DataStatus_e.[New], DataStatus_e.Modified, DataStatus_e.Deleted
						If Not Me.ParentProgram Is Nothing Then
							Me.ParentProgram.SetDataStatus(Value)
						End If
				End Select
			End If

		End Set

	End Property

	''' <summary>
	''' This skips IsValidDSChange and notifies the parent whenever the status actually changes.
	''' With no parent, the status is already set before the exception is swallowed.
	''' </summary>
	Public Sub SetDataStatus(ByVal ds As DataStatus_e)
		Try
			If Me.m_enumDataStatus <> ds Then
				Me.m_enumDataStatus = ds
				Me.ParentProgram.SetDataStatus(ds)
			End If
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Loaded or Modified may move to any status except New. New may move only to Loaded or
	''' Deleted, and NotLoaded may move to anything. Any other current status falls through and
	''' yields False.
	''' </summary>
	Private Function IsValidDSChange(ByVal currentStatus As SharedLib.DataStatus_e, ByVal newStatus As SharedLib.DataStatus_e) As Boolean
		Try
			Select Case currentStatus
				Case DataStatus_e.Loaded
					If Not (newStatus = DataStatus_e.[New]) Then
						Return True
					Else
						Return False
					End If
				Case DataStatus_e.Modified
					If Not (newStatus = DataStatus_e.[New]) Then
						Return True
					Else
						Return False
					End If
				Case DataStatus_e.[New]
					If newStatus = DataStatus_e.Loaded Or newStatus = DataStatus_e.Deleted Then
						Return True
					Else
						Return False
					End If
				Case DataStatus_e.NotLoaded
					Return True
			End Select
		Catch ex As Exception

		End Try
	End Function
	Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

	End Function

	Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.WriteToDB
		Try
			Select Case Me.m_enumDataStatus
				Case DataStatus_e.[New]
				Case DataStatus_e.Deleted
				Case DataStatus_e.Modified

			End Select
		Catch ex As Exception
		End Try
	End Function

	Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.RefreshFromDB
	End Function
	Public Sub SetStartTime(ByVal timeVal As DateTime) Implements IStartTime.SetStartTime
		' This stores the time portion directly, bypassing the StartTime setter's short-time
		' formatting and its status updates.
		Me.m_strStart = CStr(DateAndTime.TimeValue(timeVal))
	End Sub
End Class
