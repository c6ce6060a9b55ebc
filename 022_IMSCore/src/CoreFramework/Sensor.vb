' Holds one sensor's configuration and tracks whether it needs saving. Setters of the persisted
' settings mark DataStatus as Updated unless LoadStatusManager reports a load in progress. An
' Updated status is then pushed up to the owning controller's site system. WriteToDB reads that
' status to choose insert, delete or modify calls; it acts only when the object is a SensorACC,
' and it writes the sensor's responses alongside it. Clone builds a copy of the runtime type by
' reflection, copying public fields and then public properties, and it clones values and
' collection items that implement ICloneable.
Imports System
Imports System.Collections
Imports System.Reflection
Imports ControllerEmulation.SharedLib
Imports L337Toolkit
Imports GenericCommManager
Imports IMSCore.IMMSSQLDBAccess

Namespace CoreFramework
    <Serializable()> Public Class Sensor
        Implements ControllerEmulation.SharedLib.IDataObject, System.ICloneable

#Region " Private Fields"

        ''' <summary>
        ''' SensorNumber and SensorID (next field) change without marking the object Updated, unlike
        ''' the other settings.
        ''' </summary>
        Private mintSensorNumber As Integer
        Private mintSensorID As Integer
        Private mSensorResponse As IMMSEnums.SensorResponse_e = IMMSEnums.SensorResponse_e.Report_Only
        Private mSensorType As IMMSEnums.SensorTypes_e = IMMSEnums.SensorTypes_e.None
        Private mintSensorTriggerDelay As Integer
        Private mintSensorShutdownTime As Integer
        Private mstrSensorName As String
        ''' <summary>
        ''' SetDataStatus and WriteToDB read and write this field directly; the DataStatus property
        ''' adds a validity check and site propagation on top of it.
        ''' </summary>
        Private mDataStatus As ControllerEmulation.SharedLib.DataStatus_e
        ''' <summary>
        ''' The DataStatus setter reads this field to reach the site. SensorACC declares its own
        ''' controller field and property that shadow this one, so a SensorACC's base controller is
        ''' set only through this property.
        ''' </summary>
        Private mController As CoreFramework.ControllerBase

        ''' <summary>
        ''' One instance is shared by every Sensor. The setters consult LoadStatusManager.IsLoading
        ''' on the type, not this instance.
        ''' </summary>
        Public Shared Property MainDBStatus As LoadStatusManager = New LoadStatusManager

#End Region
#Region " Property"
        Public Property Controller() As CoreFramework.ControllerBase
            Get
                Return mController
            End Get
            Set(ByVal Value As CoreFramework.ControllerBase)

                mController = Value
            End Set
        End Property

        Public Property SensorName() As String
            Get
                Return mstrSensorName
            End Get
            Set(ByVal Value As String)

                mstrSensorName = Value
                ' Changes made while LoadStatusManager.IsLoading is set leave DataStatus as it is,
                ' so filling a sensor during a load does not mark it for writing.
                If Not LoadStatusManager.IsLoading Then
                    DataStatus = DataStatus_e.Updated
                End If
            End Set
        End Property
        Public Property SensorID() As Integer
            Get
                Return mintSensorID
            End Get
            Set(ByVal Value As Integer)
                mintSensorID = Value
            End Set
        End Property

        ''' <summary>
        ''' Sets the status directly, skipping both the IMMSTools.IsNewstatusValid check and the
        ''' push to the site system that the DataStatus setter performs.
        ''' </summary>
        Public Sub SetDataStatus(ByVal ds As DataStatus_e)
            mDataStatus = ds
        End Sub
        Public Property SensorShutdownTime() As Integer
            Get
                Return mintSensorShutdownTime
            End Get
            Set(ByVal Value As Integer)
                mintSensorShutdownTime = Value
                If Not LoadStatusManager.IsLoading Then

                    DataStatus = DataStatus_e.Updated
                End If
            End Set
        End Property
        Public Property SensorTriggerDelay() As Integer
            Get
                Return mintSensorTriggerDelay
            End Get
            Set(ByVal Value As Integer)

                mintSensorTriggerDelay = Value
                If Not LoadStatusManager.IsLoading Then

                    DataStatus = DataStatus_e.Updated
                End If
            End Set
        End Property
        Public Property SensorType() As IMMSEnums.SensorTypes_e
            Get
                Return mSensorType
            End Get
            Set(ByVal Value As IMMSEnums.SensorTypes_e)

                mSensorType = Value
                If Not LoadStatusManager.IsLoading Then

                    DataStatus = DataStatus_e.Updated
                End If
            End Set
        End Property
        Public Property SensorResponse() As IMMSEnums.SensorResponse_e
            Get
                Return mSensorResponse
            End Get
            Set(ByVal Value As IMMSEnums.SensorResponse_e)
                mSensorResponse = Value

                If Not LoadStatusManager.IsLoading Then
                    DataStatus = DataStatus_e.Updated
                End If
            End Set
        End Property


        Public Property SensorNumber() As Integer
            Get
                Return mintSensorNumber
            End Get
            Set(ByVal Value As Integer)
                mintSensorNumber = Value
            End Set
        End Property

        Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements IDataObject.DataStatus
            Get
                Return mDataStatus
            End Get
            Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)
                ' A new status is stored only when IMMSTools.IsNewstatusValid accepts the move
                ' from the current one. A rejected value leaves mDataStatus and the site
                ' unchanged.
                If IMMSTools.IsNewstatusValid(mDataStatus, Value) Then
                    mDataStatus = Value

                    ' Both the controller and its site must exist before propagating; for a sensor
                    ' without a controller the status stays local.
                    If Not Controller Is Nothing Then
                        If Not Controller.Site Is Nothing Then

                            ' Only Updated travels upward, so NewValue or DeleteValue stay on the
                            ' sensor. For example, changing SensorName outside a load sets this
                            ' sensor to Updated and also sets Controller.Site.System.DataStatus to
                            ' Updated.
                            If mDataStatus = DataStatus_e.Updated Then Controller.Site.System.DataStatus = DataStatus_e.Updated

                        End If
                    End If

                End If
            End Set
        End Property

#End Region

#Region " Methods"
        Public Function RefreshFromDB(ByRef conn As IDbConnection) As Boolean Implements IDataObject.RefreshFromDB

        End Function
        Public Function RefreshFromDB(ByRef conn As IDbConnection, getParam As Object) As Boolean Implements IDataObject.RefreshFromDB

        End Function

        ''' <summary>
        ''' Persists the sensor according to mDataStatus. Returns True on completion, including when
        ''' nothing was written, or False after an exception was passed to
        ''' UnexpectedExceptionHandler.
        ''' </summary>
        Public Function WriteToDB(ByRef Conn As IDbConnection) As Boolean Implements IDataObject.WriteToDB
            Dim intIndex As Integer
            Try

                ' Only SensorACC instances are written; for any other Sensor the method does
                ' nothing and returns True.
                If TypeOf Me Is SensorACC Then
                    Select Case mDataStatus

                        Case DataStatus_e.NewValue

                            ' The Add calls cast Conn to SqlConnection, so any other connection
                            ' type raises InvalidCastException, which the Catch turns into a False
                            ' result. The sensor is added before its responses.
                            Call IMMSSQL2005DBAccess.AddACCSensor(CType(Conn, System.Data.SqlClient.SqlConnection), CType(Me, SensorACC), False)

                            For Each accResponse As ACCSensorResponse In CType(Me, SensorACC).SensorResponses
                                Call IMMSSQL2005DBAccess.AddACCSensorResponse(CType(Conn, System.Data.SqlClient.SqlConnection), accResponse, False)
                            Next

                        Case DataStatus_e.DeleteValue
                            ' Walks the responses from last to first because each one is removed
                            ' from the collection inside the loop; a forward walk would shift
                            ' unvisited items onto indexes already passed. For example, with 3
                            ' responses the indexes visited are 2, 1, 0.
                            For intIndex = CType(Me, SensorACC).SensorResponses.Count - 1 To 0 Step -1
                                Dim accResponse As ACCSensorResponse = CType(Me, SensorACC).SensorResponses.Item(intIndex)
                                Call IMMSSQL2005DBAccess.DeleteACCSensorResponse(Conn, accResponse)
                                CType(Me, SensorACC).SensorResponses.Remove(accResponse)
                            Next
                            ' The sensor itself is deleted only after all its responses have been
                            ' deleted and removed.
                            Call IMMSSQL2005DBAccess.DeleteACCSensor(Conn, CType(Me, SensorACC))


                        ' An Updated sensor rewrites itself and every current response. Statuses
                        ' other than NewValue, DeleteValue and Updated write nothing.
                        Case DataStatus_e.Updated

                            Call IMMSSQL2005DBAccess.ModifyACCSensor(Conn, CType(Me, SensorACC))

                            For Each accResponse As ACCSensorResponse In CType(Me, SensorACC).SensorResponses
                                Call IMMSSQL2005DBAccess.ModifyACCSensorResponse(Conn, accResponse)
                            Next

                    End Select
                End If
                Return True
            Catch ex As Exception

                ' A failure at any step stops the remaining calls for this sensor; calls already
                ' made are not undone here.
                Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                ueh.HandleException(ex, True)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Creates a new object of the runtime type through its parameterless constructor, so a
        ''' SensorACC is cloned as a SensorACC, then copies state in two passes. Any exception
        ''' escaping the inner handlers falls to the empty outer Catch, and the method then returns
        ''' Nothing.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Try
                Dim MyBaseFields() As FieldInfo
                Dim MyFields() As FieldInfo
                Dim CloneInt As ICloneable
                Dim Enumer As IEnumerable
                Dim Obj As Object
                Dim De As DictionaryEntry
                Dim instance As Object
                Dim index As Integer
                Dim field As FieldInfo
                Dim ic As Type
                Dim EnumInt As Type
                Dim FieldType2 As Type
                Dim FieldType3 As Type
                Dim BaseFieldList As IList
                Dim BaseFieldDict As IDictionary
                Dim PropsBase() As PropertyInfo
                Dim PInfo As PropertyInfo
                Dim intRet As Integer

                instance = Activator.CreateInstance(Me.GetType())
                index = 0
                ' Both arrays come from the same runtime type, so MyBaseFields(index) is the
                ' copy's counterpart of the field being read. GetFields with no binding flags
                ' returns public fields only, so this class's private fields reach the copy
                ' through the property pass below.
                MyBaseFields = instance.GetType.GetFields()
                MyFields = Me.GetType.GetFields

                For Each field In MyFields

                    ' A value whose declared type implements ICloneable is stored as its clone;
                    ' otherwise the value or reference itself is copied. A failed clone or
                    ' assignment is reported, and the loop goes on with the next field.
                    ic = field.FieldType.GetInterface("ICloneable", True)
                    If Not ic Is Nothing Then

                        CloneInt = CType(field.GetValue(Me), ICloneable)

                        Try
                            MyBaseFields(index).SetValue(instance, CloneInt.Clone())
                        Catch ex As Exception

                            Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                            ueh.HandleException(ex, True)
                        End Try
                    Else
                        Try
                            MyBaseFields(index).SetValue(instance, field.GetValue(Me))
                        Catch ex As Exception

                            Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                            ueh.HandleException(ex, True)
                        End Try
                    End If

                    ' =================================== More objects cloning

                    EnumInt = field.FieldType.GetInterface("IEnumerable", True)

                    ' Collections get a second step after the assignment above: each ICloneable
                    ' element is replaced by its clone at the same position in the copy's list, or
                    ' under the same key in the copy's dictionary. When the collection itself was
                    ' not cloned, the copy holds the same collection object, so the replacements
                    ' happen in the collection both objects share.
                    If Not EnumInt Is Nothing Then
                        Enumer = CType(field.GetValue(Me), IEnumerable)
                        FieldType2 = MyBaseFields(index).FieldType.GetInterface("IList", True)
                        FieldType3 = MyBaseFields(index).FieldType.GetInterface("IDictionary", True)
                        intRet = 0

                        If Not FieldType2 Is Nothing Then

                            BaseFieldList = CType(MyBaseFields(index).GetValue(instance), IList)
                            For Each Obj In Enumer
                                ic = Obj.GetType.GetInterface("ICloneable", True)
                                If Not ic Is Nothing Then
                                    CloneInt = CType(Obj, ICloneable)

                                    BaseFieldList.Item(intRet) = CloneInt.Clone

                                End If

                                ' The position advances for every element, cloned or not, so list
                                ' indexes stay aligned with the source. For example, with A (not
                                ' cloneable) then B (cloneable), B's clone goes to index 1.
                                intRet += 1

                            Next 'Enum Obj
                        ElseIf Not FieldType3 Is Nothing Then

                            BaseFieldDict = CType(MyBaseFields(index).GetValue(instance), IDictionary)
                            intRet = 0

                            For Each De In Enumer
                                ic = De.Value.GetType.GetInterface("ICloneable", True)

                                If Not ic Is Nothing Then
                                    CloneInt = CType(De.Value, ICloneable)

                                    BaseFieldDict.Item(De.Key) = CloneInt.Clone 'VALUE

                                End If

                                intRet += 1

                            Next
                        End If

                    End If


                    ' Advances for every field so that MyBaseFields(index) stays paired with the
                    ' field being read.
                    index += 1 'getFields
                Next

                '========================================================================================
                'Getters and Setters
                Try 'properties

                    ' The second pass covers public properties, again paired by index because
                    ' PropsBase comes from the same type. Values go through the setters, so
                    ' setters that mark DataStatus as Updated do so on the copy unless
                    ' LoadStatusManager.IsLoading is set.
                    PropsBase = instance.GetType.GetProperties

                    index = 0

                    For Each PInfo In Me.GetType.GetProperties

                        ' Item is skipped because an indexed property cannot be read with Nothing
                        ' as its index arguments; index still advances for it below.
                        If PInfo.Name <> "Item" Then

                            ic = PInfo.PropertyType.GetInterface("ICloneable", True)

                            If Not ic Is Nothing Then

                                CloneInt = CType(PInfo.GetValue(Me, Nothing), ICloneable)

                                ' A read-only property is read but never assigned on the copy.
                                If PInfo.CanWrite Then
                                    Try
                                        PropsBase(index).SetValue(instance, CloneInt.Clone, Nothing)
                                    Catch ex As Exception

                                        Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                                        ueh.HandleException(ex, True)
                                    End Try
                                End If
                            Else
                                If PInfo.CanWrite Then
                                    Try
                                        PropsBase(index).SetValue(instance, PInfo.GetValue(Me, Nothing), Nothing)
                                    Catch ex As Exception

                                        Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                                        ueh.HandleException(ex, True)
                                    End Try
                                End If

                            End If

                            ' =================================== More objects cloning

                            EnumInt = PInfo.PropertyType.GetInterface("IEnumerable", True)

                            ' Applies the same element-level cloning as the field pass to
                            ' collection-typed properties whose copy exposes IList or IDictionary.
                            If Not EnumInt Is Nothing Then
                                Enumer = CType(PInfo.GetValue(Me, Nothing), IEnumerable)
                                FieldType2 = PropsBase(index).PropertyType.GetInterface("IList", True)
                                FieldType3 = PropsBase(index).PropertyType.GetInterface("IDictionary", True)
                                intRet = 0

                                If Not FieldType2 Is Nothing Then

                                    BaseFieldList = CType(PropsBase(index).GetValue(instance, Nothing), IList)

                                    For Each Obj In Enumer
                                        ic = Obj.GetType.GetInterface("ICloneable", True)
                                        If Not ic Is Nothing Then
                                            CloneInt = CType(Obj, ICloneable)

                                            BaseFieldList.Item(intRet) = CloneInt.Clone

                                        End If

                                        intRet += 1

                                    Next 'Enum Obj
                                ElseIf Not FieldType3 Is Nothing Then

                                    BaseFieldDict = CType(PropsBase(index).GetValue(instance, Nothing), IDictionary)
                                    intRet = 0

                                    For Each De In Enumer

                                        ic = De.Value.GetType.GetInterface("ICloneable", True)

                                        If Not ic Is Nothing Then

                                            CloneInt = CType(De.Value, ICloneable)


                                            BaseFieldDict.Item(De.Key) = CloneInt.Clone 'VALUE

                                        End If

                                        intRet += 1

                                    Next
                                End If

                            End If

                        End If

                        ' Advances for every property, including the skipped Item, to keep
                        ' PropsBase(index) aligned.
                        index += 1 'getProperties

                    Next

                Catch ex As Exception

                    Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                    ueh.HandleException(ex, True)
                End Try

                Return instance
            Catch ex As Exception

            End Try
        End Function

#End Region

    End Class
End Namespace
