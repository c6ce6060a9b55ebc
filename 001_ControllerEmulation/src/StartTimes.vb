Imports L337Toolkit

''' <summary>
''' Fixed-capacity list of start times. Clone copies public fields and writable public properties by
''' reflection. A private field reaches the copy only through a public property, as m_MaxTimes does
''' through MaxTimes.
''' </summary>
<Serializable()> _
Public Class StartTimes
    Inherits CollectionBase
    Implements ICloneable

    ''' <summary>
    ''' Default cap when the parameterless constructor is used. add drops new entries once Count
    ''' reaches or exceeds this value.
    ''' </summary>
    Private m_MaxTimes As Integer = 8

    ''' <summary>
    ''' Sorts with each item's own CompareTo, then renumbers LocalID from 1 in sorted order, so
    ''' three items get LocalIDs 1, 2 and 3. Every item must be a StartTime here, although add
    ''' accepts any IStartTime.
    ''' </summary>
    Public Sub Sort()
        Me.InnerList.Sort()
        Dim st As StartTime
        Dim idx As Integer = 0
        For Each st In Me.InnerList
            idx += 1
            st.LocalID = idx
        Next
    End Sub
    ''' <summary>
    ''' Removing an item that isn't in the list does nothing, and any exception is swallowed.
    ''' </summary>
    Public Sub Remove(ByVal st As StartTime)
        Try
            If Me.InnerList.Count > 0 Then
                Me.InnerList.Remove(st)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' At the cap the entry is dropped with no error, so callers can't tell it was refused.
    ''' </summary>
    Public Sub add(ByVal st As IStartTime)
        If Me.InnerList.Count >= MaxTimes Then Exit Sub
        Me.InnerList.Add(st)
    End Sub
    ''' <summary>
    ''' Items that aren't StartTime are skipped, and the cap still applies through add.
    ''' </summary>
    Public Sub AddRange(ByVal icol As ICollection)
        Dim o As Object
        For Each o In icol
            If TypeOf o Is StartTime Then
                Me.add(CType(o, StartTime))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike Remove, an out-of-range index throws here.
    ''' </summary>
    Public Sub RemoveAt(ByVal ind As Integer)
        Me.InnerList.RemoveAt(ind)
    End Sub

    Public Sub ObjectRemoved(ByRef obj As StartTime)
        Try
            Me.InnerList.Remove(obj)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' The getter returns Nothing for an out-of-range index instead of throwing; the setter still
    ''' throws.
    ''' </summary>
    Default Public Shadows Property Item(ByVal iIndex As Integer) As IStartTime
        Get
            Try
                Return CType(Me.InnerList.Item(iIndex), IStartTime)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
        Set(ByVal Value As IStartTime)
            Me.InnerList.Item(iIndex) = Value
        End Set
    End Property
    ''' <summary>
    ''' Counts entries whose StartTime IsDate accepts. The function name is the counter, so on an
    ''' exception the count reached so far is returned.
    ''' </summary>
    Public Overridable Function OnCount() As Integer
        Dim st As IStartTime
        Try
            For Each st In Me.InnerList
                If IsDate(st.StartTime) Then
                    OnCount += 1
                End If
            Next
            Return OnCount
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Lowering this doesn't remove entries already above the new cap.
    ''' </summary>
    Public Property MaxTimes() As Integer
        Get
            Return m_MaxTimes
        End Get
        Set(ByVal Value As Integer)
            m_MaxTimes = Value
        End Set
    End Property
    Public Sub New(ByVal iNumStarts As Integer)
        MyBase.New()
        m_MaxTimes = iNumStarts
    End Sub
    ''' <summary>
    ''' Clone builds its copy through Activator.CreateInstance, which needs this parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' An exception in the field loop's collection step isn't caught locally and reaches the outer
    ''' handler, and the method then returns Nothing.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Try
            ' The following will clone independent of implementation.
            Dim objCopy As Object = Activator.CreateInstance(Me.GetType())
            Dim holdTypeInterface As Type
            Dim iIndex As Integer = 0
            ' Both arrays come from the same Type, so objCopyField(iIndex) is the field being read
            ' from Me. iIndex must advance once per field to keep that pairing.
            Dim objCopyField As System.Reflection.FieldInfo() = objCopy.GetType().GetFields()

            Dim objProp As System.Reflection.FieldInfo
            For Each objProp In Me.GetType().GetFields()
                ' Does it implement the ICloneable interface?
                holdTypeInterface = objProp.FieldType.GetInterface("ICloneable", True)
                If holdTypeInterface IsNot Nothing Then
                    Dim cloneObj As ICloneable
                    ' A Nothing value makes Clone throw. The exception is reported and the copy
                    ' keeps the field's default.
                    cloneObj = CType(objProp.GetValue(Me), ICloneable)

                    Try
                        ' This property has the ICloneable interface, clone it on this property 
                        ' so the source object doesn't get set!
                        objCopyField(iIndex).SetValue(objCopy, cloneObj.Clone)
                    Catch ex As Exception
                        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        ueh.HandleException(ex, True)

                    End Try
                Else
                    ' Just copy the field
                    Try
                        objCopyField(iIndex).SetValue(objCopy, objProp.GetValue(Me))
                    Catch ex As Exception
                        Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        ueh.HandleException(ex, True)
                    End Try
                End If

                ' Does the field implement the IEnumerable interface?
                holdTypeInterface = objProp.FieldType.GetInterface("IEnumerable", True)
                If holdTypeInterface IsNot Nothing Then
                    ' If it implements the IEnumerable interface, then
                    ' loop thru the collection of objects implementing the ICloneable
                    ' interface and add each object to the cloned object's colleciton

                    Dim clnSrcEnum As IEnumerable
                    Dim clnListType As Type
                    Dim clnDictType As Type

                    ' the field on the source object
                    clnSrcEnum = CType(objProp.GetValue(Me), IEnumerable)

                    ' list interface of the field on the cloned object
                    clnListType = objCopyField(iIndex).FieldType.GetInterface("IList", True)

                    ' dictionary interface of the field on the cloned object
                    clnDictType = objCopyField(iIndex).FieldType.GetInterface("IDictionary", True)

                    Dim iIndex2 As Integer = 0

                    If clnListType IsNot Nothing Then
                        ' the list on the cloned object
                        Dim clnList As IList
                        ' Items are overwritten by position, so this list must already hold at
                        ' least as many items as the source. When the field type is ICloneable,
                        ' the step above has already put the list's own Clone here.
                        clnList = CType(objCopyField(iIndex).GetValue(objCopy), IList)

                        Dim clnItem As Object
                        ' A Nothing item throws on GetType and ends the whole clone. Items that
                        ' aren't ICloneable keep whatever the copied list holds at that position.
                        For Each clnItem In clnSrcEnum
                            holdTypeInterface = clnItem.GetType().GetInterface("ICloneable", True)
                            If holdTypeInterface IsNot Nothing Then
                                Dim clnValue As ICloneable
                                clnValue = CType(clnItem, ICloneable)
                                clnList(iIndex2) = clnValue.Clone()
                            End If
                            iIndex2 += 1
                        Next

                    ElseIf clnDictType IsNot Nothing Then
                        ' the dictionary on the cloned object
                        Dim clnDict As IDictionary
                        clnDict = CType(objCopyField(iIndex).GetValue(objCopy), IDictionary)
                        iIndex2 = 0
                        Dim entry As DictionaryEntry
                        ' Assumes the source enumerates DictionaryEntry values, as an IDictionary
                        ' does.
                        For Each entry In clnSrcEnum
                            holdTypeInterface = entry.Value.GetType().GetInterface("ICloneable", True)
                            If holdTypeInterface IsNot Nothing Then
                                Dim clnValue As ICloneable
                                clnValue = CType(entry.Value, ICloneable)
                                clnDict.Item(entry.Key) = clnValue.Clone
                            End If
                            iIndex2 += 1
                        Next
                    End If
                End If

                iIndex += 1
            Next

            Try
                ' Same pairing rule as the fields: iIndex3 advances for every property, including
                ' the skipped Item.
                Dim iIndex3 As Integer = 0
                Dim objCopyProp As System.Reflection.PropertyInfo() = objCopy.GetType().GetProperties()

                Dim objPropPI As System.Reflection.PropertyInfo
                For Each objPropPI In Me.GetType().GetProperties()
                    ' Not interested in Item, should probably use an attribute for this...
                    If objPropPI.Name <> "Item" Then

                        ' Does it implement the ICloneable interface?
                        holdTypeInterface = objPropPI.PropertyType.GetInterface("ICloneable", True)
                        If holdTypeInterface IsNot Nothing Then
                            Dim cloneObjPI As ICloneable
                            cloneObjPI = CType(objPropPI.GetValue(Me, Nothing), ICloneable)

                            If objPropPI.CanWrite Then
                                Try
                                    ' This property has the ICloneable interface, clone it on this property 
                                    ' so the source object doesn't get set!
                                    objCopyProp(iIndex3).SetValue(objCopy, cloneObjPI.Clone, Nothing)
                                Catch ex As Exception
                                    Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    ueh.HandleException(ex, True)

                                End Try
                            End If
                        Else
                            If objPropPI.CanWrite Then
                                ' Just copy the property
                                Try

                                    objCopyProp(iIndex3).SetValue(objCopy, objPropPI.GetValue(Me, Nothing), Nothing)
                                Catch ex As Exception
                                    Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    ueh.HandleException(ex, True)

                                End Try
                            End If

                        End If

                        ' Does the property implement the IEnumerable interface?
                        holdTypeInterface = objPropPI.PropertyType.GetInterface("IEnumerable", True)
                        If holdTypeInterface IsNot Nothing Then
                            ' If it implements the IEnumerable interface, then
                            ' loop thru the collection of objects implementing the ICloneable
                            ' interface and add each object to the cloned object's colleciton

                            Dim clnSrcEnum As IEnumerable
                            Dim clnListType As Type
                            Dim clnDictType As Type

                            ' the property on the source object
                            clnSrcEnum = CType(objPropPI.GetValue(Me, Nothing), IEnumerable)

                            ' list interface of the property on the cloned object
                            clnListType = objCopyProp(iIndex3).PropertyType.GetInterface("IList", True)

                            ' dictionary interface of the property on the cloned object
                            clnDictType = objCopyProp(iIndex3).PropertyType.GetInterface("IDictionary", True)

                            Dim iIndex4 As Integer = 0

                            If clnListType IsNot Nothing Then
                                ' the list on the cloned object
                                Dim clnList As IList
                                clnList = CType(objCopyProp(iIndex3).GetValue(objCopy, Nothing), IList)

                                Dim clnItem As Object
                                For Each clnItem In clnSrcEnum
                                    holdTypeInterface = clnItem.GetType().GetInterface("ICloneable", True)
                                    If holdTypeInterface IsNot Nothing Then
                                        Dim clnValue As ICloneable
                                        clnValue = CType(clnItem, ICloneable)
                                        clnList(iIndex4) = clnValue.Clone()
                                    End If
                                    iIndex4 += 1
                                Next

                            ElseIf clnDictType IsNot Nothing Then
                                ' the dictionary on the cloned object
                                Dim clnDict As IDictionary
                                clnDict = CType(objCopyProp(iIndex3).GetValue(objCopy, Nothing), IDictionary)
                                iIndex4 = 0
                                Dim entry As DictionaryEntry
                                For Each entry In clnSrcEnum
                                    holdTypeInterface = entry.Value.GetType().GetInterface("ICloneable", True)
                                    If holdTypeInterface IsNot Nothing Then
                                        Dim clnValue As ICloneable
                                        clnValue = CType(entry.Value, ICloneable)
                                        clnDict.Item(entry.Key) = clnValue.Clone
                                    End If
                                    iIndex4 += 1
                                Next
                            End If
                        End If
                    End If

                    iIndex3 += 1
                Next
            Catch ex As Exception
                ' An exception here stops the property pass, but the partly filled copy is still
                ' returned.
                Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
            End Try

            ' The items live in the inner list, which the field and property passes don't reach.
            Dim srcItem As Object
            For Each srcItem In Me.InnerList
                If TypeOf srcItem Is ICloneable Then
                    CType(objCopy, StartTimes).InnerList.Add(CType(srcItem, ICloneable).Clone())
                Else
                    CType(objCopy, StartTimes).InnerList.Add(srcItem)
                End If
            Next

            Return objCopy

        Catch ex As Exception
            Dim ueh As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
            ueh.HandleException(ex, True)
        End Try
    End Function
End Class
