' Models irrigation watering schedules: which weekdays are on, odd/even-day mode, interval length,
' seven-character Y/N on-off patterns, and days remaining until the next interval start. Each
' mutating property setter, outside a load, marks the schedule LocalNotSent and sets SendHeader on
' the owning ProgramBase. The DataStatus setter then pushes LocalNotSent up to that program and to
' its controller's site system. RemainingDay reads and writes the program's first date, so Program
' must be assigned before those members are used. Clone builds a copy through reflection over
' public fields and properties, cloning ICloneable values and the items of list and dictionary
' members.
Imports ControllerEmulation.SharedLib

Namespace CoreFramework
    ''' <summary>
    ''' Holds a single Schedule, created in the constructor and replaceable through DaySchedule; the
    ''' inherited CollectionBase list is not touched here.
    ''' </summary>
    Public Class ProgramSchedule
        Inherits System.Collections.CollectionBase

        Private mDaySchedule As Schedule

        Public Sub New()
            mDaySchedule = New Schedule
        End Sub

        Public Property DaySchedule() As Schedule
            Get
                Return mDaySchedule
            End Get
            Set(ByVal Value As Schedule)
                mDaySchedule = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The shared status manager and the owning ProgramBase are the two links outside the instance;
    ''' every change-tracking setter in this class goes through DataStatus and Program.
    ''' </summary>
    <Serializable()> Public Class Schedule
        Implements ControllerEmulation.SharedLib.IDataObject
        Implements System.ICloneable

#Region "Main DB vars"
        Private m_ScheduleMode As IMMSEnums.ScheduleMode
        ''' <summary>
        ''' Indexed Sunday = 0 through Saturday = 6, as WaterDay reads it; the False initializers
        ''' are overwritten with True by the constructor.
        ''' </summary>
        Private mDayOfWeek() As Boolean = New Boolean() {False, _
                                                        False, _
                                                        False, _
                                                        False, _
                                                        False, _
                                                        False, _
                                                        False}
        Private m_iIntervalLength As Integer
        Private mRemainingDay As Integer
        Private m_ProgramBase As ProgramBase
        ''' <summary>
        ''' Patterns are read left to right, one Y/N character per position, with at most seven
        ''' positions; see GetOnOffPatternAsBitArray.
        ''' </summary>
        Private mOddEvenOnOffPattern As String = "YYYYYYY"
        Private mIntervalOnOffPattern As String = "YYYYYYY"
        Private mIntervalOddEvenExclusion As IMMSEnums.OddEvenDayExclusion = IMMSEnums.OddEvenDayExclusion.None
#End Region
        ''' <summary>
        ''' Shared, so one manager instance is seen by every Schedule in the process until
        ''' MainDBStatus replaces it.
        ''' </summary>
        Shared mMainDBStatus As ControllerEmulation.SharedLib.LoadStatusManager = New ControllerEmulation.SharedLib.LoadStatusManager

        Public Shared Property MainDBStatus() As ControllerEmulation.SharedLib.LoadStatusManager
            Get
                Return mMainDBStatus
            End Get
            Set(ByVal Value As ControllerEmulation.SharedLib.LoadStatusManager)
                mMainDBStatus = Value
            End Set
        End Property

        ''' <summary>
        ''' Weekday names map onto dayOfWeek with Sunday at index 0 and Monday to Saturday at 1 to
        ''' 6. eEvenDay and eOddDay ignore the array and ask only whether SchedMode is even_sm or
        ''' odd_sm. Any other value leaves the result at False.
        ''' </summary>
        Default Public ReadOnly Property WaterDay(ByVal iDay As IMMSEnums.EnumDayNames) As Boolean
            Get
                Select Case iDay
                    Case IMMSEnums.EnumDayNames.eMonday
                        WaterDay = dayOfWeek(1)
                    Case IMMSEnums.EnumDayNames.eTuesday
                        WaterDay = dayOfWeek(2)
                    Case IMMSEnums.EnumDayNames.eWednesday
                        WaterDay = dayOfWeek(3)
                    Case IMMSEnums.EnumDayNames.eThursday
                        WaterDay = dayOfWeek(4)
                    Case IMMSEnums.EnumDayNames.eFriday
                        WaterDay = dayOfWeek(5)
                    Case IMMSEnums.EnumDayNames.eSaturday
                        WaterDay = dayOfWeek(6)
                    Case IMMSEnums.EnumDayNames.eSunday
                        WaterDay = dayOfWeek(0)
                    Case IMMSEnums.EnumDayNames.eEvenDay
                        WaterDay = (SchedMode = IMMSEnums.ScheduleMode.even_sm)
                    Case IMMSEnums.EnumDayNames.eOddDay
                        WaterDay = (SchedMode = IMMSEnums.ScheduleMode.odd_sm)
                End Select
            End Get
        End Property

        Public Property IntervalOddEvenExclusion() As IMMSEnums.OddEvenDayExclusion
            Get
                Return mIntervalOddEvenExclusion
            End Get
            Set(ByVal Value As IMMSEnums.OddEvenDayExclusion)
                mIntervalOddEvenExclusion = Value
                ' During a load the value is stored without raising the change flags, so loading
                ' from the database does not look like a local edit.
                If LoadStatusManager.IsLoading = False Then
                    DataStatus = ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent
                    If Not Program Is Nothing Then Program.SendHeader = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Compares case-insensitively, so "y" and "Y" both count as on. Every other character, and
        ''' an exception, falls through and returns the default False.
        ''' </summary>
        Public Shared Function IsCharOn(ByVal charVal As Char) As Boolean
            Try
                If String.Compare(charVal, "Y", True) = 0 Then
                    Return True
                End If
            Catch ex As System.Exception
                'assume it's ok
            End Try
        End Function
        ''' <summary>
        ''' Turns a BitArray into a seven-character Y/N string, with bit 0 as the leftmost
        ''' character. A Nothing or empty array gives "YYYYYYY". On an exception the function
        ''' returns Nothing.
        ''' </summary>
        Public Shared Function GetOnOffPatternFromBitArray(ByVal bitAr As System.Collections.BitArray) As String
            Try
                'changes required, 12/14/2006 requires bit from left to right not the reverse like controller does
                If bitAr Is Nothing = False AndAlso bitAr.Length > 0 Then
                    Dim tempBool As Boolean
                    Dim loop1 As Integer
                    Dim retPattern As String
                    ' retPattern starts as Nothing, which VB concatenation treats as an empty
                    ' string, so the first &= yields a one-character string.
                    For Each tempBool In bitAr
                        If tempBool Then
                            retPattern &= "Y"
                        Else
                            retPattern &= "N"
                        End If
                        ' The exit test runs after the increment, so up to eight characters are
                        ' collected before the loop stops. The Len checks below trim this to
                        ' seven.
                        loop1 += 1
                        'changes required, 12/14/2006 requires bit from left to right not the reverse like controller does
                        If loop1 > 7 Then Exit For
                    Next
                    ' Short input is padded with Y (on). For example, bits True,False,True give
                    ' "YNY" and then "YNYYYYY".
                    If Len(retPattern) < 7 Then
                        'add remaining days
                        Dim newLen As Integer = 7 - Len(retPattern)
                        For loop1 = 1 To newLen
                            retPattern &= "Y"
                        Next
                        Return Microsoft.VisualBasic.Left(retPattern, 7)
                    ElseIf Len(retPattern) > 7 Then
                        'chop to 7
                        Return Microsoft.VisualBasic.Left(retPattern, 7)
                    Else
                        Return retPattern
                    End If
                Else
                    Return "YYYYYYY"
                End If
            Catch ex As System.Exception
                'assume it's ok
            End Try
        End Function

        ''' <summary>
        ''' Inverse of GetOnOffPatternFromBitArray: character i sets bit i. The result always has
        ''' seven bits and starts all False, so a short pattern such as "YN" leaves bits 2 to 6 off.
        ''' This differs from the Y padding used in the other direction.
        ''' </summary>
        Public Shared Function GetOnOffPatternAsBitArray(ByVal patternIn As String) As System.Collections.BitArray
            Try
                Dim retBitArray As New System.Collections.BitArray(7, False)
                Dim loop2 As Integer
                Dim parseChar As Char
                For Each parseChar In patternIn
                    ' Spaces are skipped explicitly but still use up a position, because loop2
                    ' advances for every character.
                    If Asc(parseChar) <> &H20 AndAlso Schedule.IsCharOn(parseChar) Then
                        'changes required, 12/14/2006 requires bit from left to right not the reverse like controller does
                        retBitArray.Item(loop2) = True
                    End If
                    loop2 += 1
                    ' Characters past the seventh are ignored. A Nothing patternIn throws at the
                    ' For Each and the catch returns Nothing.
                    If loop2 >= 7 Then
                        Exit For
                    End If
                Next

                Return retBitArray
            Catch ex As System.Exception
                'assume it's ok
            End Try
        End Function

        ''' <summary>
        ''' No length or character check is made here. Callers that need seven Y/N positions should
        ''' convert through GetOnOffPatternAsBitArray.
        ''' </summary>
        Public Property OddEvenOnOffPattern() As String
            Get
                Return mOddEvenOnOffPattern
            End Get
            Set(ByVal Value As String)
                mOddEvenOnOffPattern = Value
                If LoadStatusManager.IsLoading = False Then
                    DataStatus = ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent
                    If Not Program Is Nothing Then Program.SendHeader = True
                End If
            End Set
        End Property

        Public Property IntervalOnOffPattern() As String
            Get
                Return mIntervalOnOffPattern
            End Get
            Set(ByVal Value As String)
                mIntervalOnOffPattern = Value
                If LoadStatusManager.IsLoading = False Then
                    DataStatus = ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent
                    If Not Program Is Nothing Then Program.SendHeader = True
                End If
            End Set
        End Property

        Public Property Program() As ProgramBase
            Get
                Return m_ProgramBase
            End Get
            Set(ByVal Value As ProgramBase)
                m_ProgramBase = Value
            End Set
        End Property

        Public Property SchedMode() As IMMSEnums.ScheduleMode
            Get
                Return m_ScheduleMode
            End Get
            Set(ByVal Value As IMMSEnums.ScheduleMode)
                m_ScheduleMode = Value
                If LoadStatusManager.IsLoading = False Then
                    DataStatus = ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent
                    If Not Program Is Nothing Then Program.SendHeader = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter replaces the whole array and raises the change flags. Writing one element, as
        ''' the constructor does, changes the array in place and raises nothing.
        ''' </summary>
        Public Property dayOfWeek() As Boolean()
            Get
                Return mDayOfWeek
            End Get
            Set(ByVal Value As Boolean())
                mDayOfWeek = Value
                If LoadStatusManager.IsLoading = False Then
                    DataStatus = ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent
                    If Not Program Is Nothing Then Program.SendHeader = True
                End If
            End Set
        End Property
        ''' <summary>
        ''' Stores the raw value without clamping and without raising change flags, for example
        ''' while data is being filled in. The IntervalLength getter clamps it on first read.
        ''' </summary>
        Public Sub SetIntervalLength(ByVal il As Integer)
            Try
                'set to int value disabling the trigger
                m_iIntervalLength = il
            Catch ex As System.Exception
                'assume this is not an laviad Exception
            End Try
        End Sub
        ''' <summary>
        ''' The range is kept at 1 to 31 days on both paths. The getter also writes the clamped
        ''' value back, so a value of 0 stored through SetIntervalLength becomes 1 in the field
        ''' after the first read.
        ''' </summary>
        Public Property IntervalLength() As Integer
            Get
                If m_iIntervalLength < 1 Then
                    m_iIntervalLength = 1
                End If
                If m_iIntervalLength > 31 Then
                    m_iIntervalLength = 31
                End If
                Return m_iIntervalLength
            End Get
            Set(ByVal Value As Integer)
                ' Out-of-range input is clamped rather than rejected: 0 is stored as 1 and 45 as
                ' 31.
                If Value < 1 Then
                    Value = 1
                End If
                If Value > 31 Then
                    Value = 31
                End If
                m_iIntervalLength = Value
                If LoadStatusManager.IsLoading = False Then
                    DataStatus = ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent
                    If Not Program Is Nothing Then Program.SendHeader = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same effect as the RemainingDay setter without change tracking. Because SetFirstDate
        ''' runs first, a failure there (for example, no Program) leaves mRemainingDay unchanged,
        ''' and the exception is swallowed.
        ''' </summary>
        Public Sub SetRemainingDay(ByVal rd As Integer)
            Try
                'set to int value disabling the trigger
                Program.SetFirstDate(DateAdd("d", rd, Now))
                mRemainingDay = rd
            Catch ex As System.Exception
                'assume this is not an laviad Exception
            End Try
        End Sub
        ''' <summary>
        ''' Requires Program to be assigned; the getter dereferences it without a check. The result
        ''' is never negative and is cached in mRemainingDay.
        ''' </summary>
        Public Property RemainingDay() As Integer
            Get
                ' Converting Now to a string and back through DateValue drops the time of day, so
                ' whole days are compared.
                Dim dtCurrentDate As Date = DateValue(CType(Now, String))
                Dim dtInputDate As Date
                Dim prog As ProgramBase = Me.Program
                Dim iDiff As Integer
                ' When the program has no usable first date, the result is 0.
                If IsDate(prog.FirstDate) Then
                    dtInputDate = prog.FirstDate
                Else
                    mRemainingDay = 0
                    Return mRemainingDay
                End If
                'get time diff between current date and first date
                iDiff = DateDiff("d", dtInputDate, dtCurrentDate)
                ' First date in the past: find the next interval boundary on or after today.
                ' Example: first date 10 days ago, interval 3. Then 10/3 = 3.33 rounds up to 4,
                ' the boundary is first date + 12 days, which is today + 2, so the result is 2.
                ' With 9 days elapsed the boundary is today and the result is 0.
                If iDiff > 0 Then
                    'get number of intervals
                    If IntervalLength <> 0 Then
                        ' -Int(-x) rounds x up to the next whole number (ceiling), since Int
                        ' rounds toward negative infinity.
                        iDiff = -Int(-(iDiff / IntervalLength))
                        'get that xdate
                        iDiff = DateDiff("d", dtCurrentDate, DateAdd("d", iDiff * IntervalLength, dtInputDate))
                    Else
                        iDiff = 0
                    End If
                Else
                    ' First date today or in the future: DateDiff is zero or negative, so negating
                    ' gives the days left until it. A first date 5 days ahead gives 5.
                    iDiff = -iDiff
                End If
                If iDiff < 0 Then iDiff = 0
                mRemainingDay = iDiff
                Return mRemainingDay
            End Get
            Set(ByVal Value As Integer)
                ' Sets the program's first date to Now plus Value days. Because Now is used, the
                ' stored first date keeps the current time of day. A Nothing Program throws here
                ' before anything is stored.
                Dim prog As ProgramBase = Me.Program
                prog.SetFirstDate(DateAdd("d", Value, Now))
                mRemainingDay = Value
                If LoadStatusManager.IsLoading = False Then
                    DataStatus = ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent
                    If Not Program Is Nothing Then Program.SendHeader = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' All seven weekdays start on. Writing through the getter's array changes elements in
        ''' place, so the new object raises no change flags.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            For i As Integer = 0 To 6
                dayOfWeek(i) = True
            Next
        End Sub

        '**************************************
        '
        'highly recommthe implementer NOT just return the value of a private member variable
        'unless the logic to get the correct value is very small
        'in many cases some amount of verification should be performed on your member variable
        '*****************************************
        Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
            Get
                Return mStatus
            End Get
            Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)
                ' A new status is accepted only if IMMSTools.IsNewstatusValid allows the
                ' transition from the current one; otherwise the assignment is silently ignored.
                If IMMSTools.IsNewstatusValid(mStatus, Value) Then
                    mStatus = Value
                    ' For InDB, LocalNotSent and ToRemove, the owning program is marked
                    ' LocalNotSent, then the site's system. This needs both Program and its
                    ' Controller to be present, and the site step also needs Site.
                    Select Case mStatus
                        Case ControllerEmulation.SharedLib.DataStatus_e.InDB, _
                        ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent, _
                        ControllerEmulation.SharedLib.DataStatus_e.ToRemove
                            'put a class specific operation here
                            If Not Program Is Nothing AndAlso Not Program.Controller Is Nothing Then
                                Program.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent
                                If Not Program.Controller.Site Is Nothing Then Program.Controller.Site.System.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.LocalNotSent
                            End If
                    End Select
                End If
            End Set
        End Property
        ''' <summary>
        ''' New schedules start as NotInDB, so the first accepted transition is checked against that
        ''' state.
        ''' </summary>
        Private mStatus As ControllerEmulation.SharedLib.DataStatus_e = ControllerEmulation.SharedLib.DataStatus_e.NotInDB

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB


        End Function
        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB


        End Function

        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB

        End Function

        '*********************************
        'this code need to have full write access to the entire class, the only way to properly handle
        'deep copy polymorphysm.  Here we use reflection as much as possible. There are many exception handlers
        'catching cases where an item is non existant or readonly
        '*********************************
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Any exception that escapes to the outer catch makes Clone return Nothing.
            Try

                Dim retObj As Object
                ' The copy has the runtime type of Me, so a subclass is cloned as the subclass,
                ' and its constructor runs (all weekdays on) before values are copied over.
                retObj = Activator.CreateInstance(Me.GetType)
                Dim rInfo As System.Reflection.FieldInfo
                Dim foundType As System.Type

                'use reflection to copy the data first
                'copy the deriving class information
                Dim objFieldArray() As System.Reflection.FieldInfo = retObj.GetType.GetFields()
                Dim newObjFieldArray() As System.Reflection.FieldInfo = Me.GetType.GetFields()
                Dim newFieldIndex As Integer = 0
                For Each rInfo In newObjFieldArray
                    ' A field whose type implements ICloneable gets a clone of its value. Other
                    ' fields get the value itself, so reference types end up shared between the
                    ' original and the copy.
                    foundType = rInfo.FieldType.GetInterface("ICloneable", True)
                    If Not foundType Is Nothing Then
                        Dim tObj As ICloneable
                        tObj = rInfo.GetValue(Me)
                        Try
                            ' A Nothing field value throws on tObj.Clone. The handler is called
                            ' with the exception and the loop continues with the next field.
                            objFieldArray(newFieldIndex).SetValue(retObj, tObj.Clone)
                        Catch ex As System.Exception
                            Dim eh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                            eh.HandleException(ex, True)
                        End Try
                    Else
                        Try
                            objFieldArray(newFieldIndex).SetValue(retObj, rInfo.GetValue(Me))
                        Catch ex As System.Exception
                            Dim eh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                            eh.HandleException(ex, True)
                        End Try
                    End If
                    ' A field that is also enumerable gets a second pass: after the whole value
                    ' was set above, each ICloneable item is cloned into the target at the same
                    ' index or key.
                    foundType = rInfo.FieldType.GetInterface("IEnumerable", True)
                    If Not foundType Is Nothing Then
                        'we have a collection to handle
                        Dim eN As System.Collections.IEnumerable
                        eN = rInfo.GetValue(Me)
                        'in our classes we only use objects which are cloneable
                        Dim targetList As System.Collections.IList
                        Dim targetDictionary As System.Collections.IDictionary

                        Dim tInterface As System.Type
                        ' The branch is chosen from the target field's declared type. IList is
                        ' checked before IDictionary.
                        tInterface = objFieldArray(newFieldIndex).FieldType.GetInterface("IList", True)
                        Dim tDictInterface As System.Type
                        tDictInterface = objFieldArray(newFieldIndex).FieldType.GetInterface("IDictionary", True)

                        Dim insertIndex As Integer = 0
                        If Not tInterface Is Nothing Then
                            targetList = objFieldArray(newFieldIndex).GetValue(retObj)
                            For Each sourceObject As Object In eN

                                foundType = sourceObject.GetType.GetInterface("ICloneable", True)
                                If Not foundType Is Nothing Then
                                    Dim iC As ICloneable
                                    iC = sourceObject
                                    ' Items are assigned by index, which requires the target list
                                    ' to already hold an element at insertIndex; the list set just
                                    ' above is used as that target.
                                    targetList.Item(insertIndex) = iC.Clone
                                End If
                                insertIndex += 1
                            Next

                        ElseIf Not tDictInterface Is Nothing Then
                            ' Source entries are cast to DictionaryEntry, so the source must
                            ' enumerate as a non-generic dictionary does.
                            targetDictionary = objFieldArray(newFieldIndex).GetValue(retObj)
                            insertIndex = 0
                            For Each sourceObject As Object In eN
                                Dim de As Collections.DictionaryEntry = CType(sourceObject, Collections.DictionaryEntry)
                                'dictionary, recall dictionary from XMLserialize craps out
                                foundType = de.Value.GetType.GetInterface("ICloneable", True)
                                If Not foundType Is Nothing Then
                                    Dim iC As ICloneable
                                    iC = de.Value
                                    ' Assigning through Item by key replaces the existing entry or
                                    ' adds a new one. Values that are not ICloneable keep the
                                    ' reference copied earlier.
                                    targetDictionary.Item(de.Key) = iC.Clone
                                End If
                                insertIndex += 1
                            Next

                        End If
                    End If
                    newFieldIndex += 1
                Next
                'copy the properties
                Try
                    ' Properties are copied after fields, so their setters run on the copy. While
                    ' no load is in progress, that raises the usual LocalNotSent and SendHeader
                    ' side effects.
                    Dim objPropertiesArray() As System.Reflection.PropertyInfo = retObj.GetType.GetProperties()
                    newFieldIndex = 0
                    Dim navinfo As System.Reflection.PropertyInfo
                    Dim newPropertiesArray() As System.Reflection.PropertyInfo = Me.GetType.GetProperties()
                    For Each navinfo In newPropertiesArray

                        ' Properties named Item are skipped because an indexer cannot be read with
                        ' a Nothing index list.
                        If Not navinfo.Name = "Item" Then
                            foundType = navinfo.PropertyType.GetInterface("ICloneable", True)
                            If Not foundType Is Nothing Then
                                Dim tObj As ICloneable
                                tObj = navinfo.GetValue(Me, Nothing)
                                ' Only writable properties are copied; read-only ones keep
                                ' whatever the new instance computed for itself. Failures, such as
                                ' RemainingDay running while the copy has no Program, go to the
                                ' handler and the loop continues.
                                If navinfo.CanWrite = True Then
                                    Try
                                        objPropertiesArray(newFieldIndex).SetValue(retObj, tObj.Clone, Nothing)
                                    Catch ex As System.Exception
                                        Dim eh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                        eh.HandleException(ex, True)
                                    End Try
                                End If
                            Else
                                If navinfo.CanWrite = True Then
                                    Try
                                        objPropertiesArray(newFieldIndex).SetValue(retObj, navinfo.GetValue(Me, Nothing), Nothing)
                                    Catch ex As System.Exception
                                        Dim eh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                        eh.HandleException(ex, True)
                                    End Try

                                End If
                            End If
                            ' Worked case: dayOfWeek is Boolean(), which is ICloneable, so the
                            ' copy gets its own array above. It is also an IList, but Boolean
                            ' items are not ICloneable, so this loop writes nothing. String
                            ' patterns are enumerable Chars and are not lists or dictionaries, so
                            ' they skip both branches.
                            foundType = navinfo.PropertyType.GetInterface("IEnumerable", True)
                            If Not foundType Is Nothing Then
                                'we have a collection to handle
                                Dim eN As System.Collections.IEnumerable
                                eN = navinfo.GetValue(Me, Nothing)
                                'in our classes we only use objects which are cloneable
                                Dim targetList As System.Collections.IList
                                Dim targetDictionary As System.Collections.IDictionary
                                Dim tInterface As System.Type
                                tInterface = objPropertiesArray(newFieldIndex).PropertyType.GetInterface("IList", True)
                                Dim tDictInterface As System.Type
                                tDictInterface = objPropertiesArray(newFieldIndex).PropertyType.GetInterface("IDictionary", True)

                                Dim insertIndex As Integer = 0
                                If Not tInterface Is Nothing Then
                                    ' Same index-by-index overwrite as the field pass, using the
                                    ' value just written to the copy's property.
                                    targetList = objPropertiesArray(newFieldIndex).GetValue(retObj, Nothing)
                                    For Each sourceObject As Object In eN

                                        foundType = sourceObject.GetType.GetInterface("ICloneable", True)
                                        If Not foundType Is Nothing Then
                                            Dim iC As ICloneable
                                            iC = sourceObject
                                            targetList.Item(insertIndex) = iC.Clone
                                        End If
                                        insertIndex += 1
                                    Next

                                ElseIf Not tDictInterface Is Nothing Then
                                    targetDictionary = objPropertiesArray(newFieldIndex).GetValue(retObj, Nothing)
                                    insertIndex = 0
                                    For Each sourceObject As Object In eN
                                        Dim de As Collections.DictionaryEntry = CType(sourceObject, Collections.DictionaryEntry)
                                        'dictionary, recall dictionary from XMLserialize craps out
                                        foundType = de.Value.GetType.GetInterface("ICloneable", True)
                                        If Not foundType Is Nothing Then
                                            Dim iC As ICloneable
                                            iC = de.Value
                                            targetDictionary.Item(de.Key) = iC.Clone
                                        End If
                                        insertIndex += 1
                                    Next

                                End If
                            End If
                        End If
                        newFieldIndex += 1
                    Next
                Catch ex As System.Exception
                    ' An exception outside the inner Try blocks ends the property pass here. The
                    ' object, with whatever was copied so far, is still returned below.
                    Dim eh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                    eh.HandleException(ex, True)
                End Try
                ' Returned as Object, so callers cast it back to Schedule or to the subclass type.
                Return retObj

            Catch ex As System.Exception
                'if this exception occurs verify all subclasses are serializable
                'also verify if any of this classes variables objects are not serializable

            End Try

        End Function

    End Class
End Namespace
