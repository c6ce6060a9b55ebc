' Models per-program sensor responses for an ACC controller. Each ACCSensorResponse ties one
' 1-based sensor input to one program and holds a program/controller response and a site response;
' ACCSensorResponses holds one such response per program for a single sensor. The response and
' send-flag setters mark an object Changed only while LoadStatusManager.IsLoading is false, and
' they write the status field directly. Only the DataStatus property validates a transition and
' pushes Changed up to the controller's sensor and the site system. Both classes clone by
' reflection over public members, then patch state that pass does not reach.
Namespace CoreFramework
Public Class ACCSensorResponse
    Implements ControllerEmulation.SharedLib.IDataObject
    Implements ICloneable

#Region " Attributes "
    ''' <summary>
    ''' Owning program. ProgramID and ControllerID read through it, and the DataStatus setter
    ''' reaches the controller's sensors and site through it, so it must be set before the status is
    ''' set to Changed.
    ''' </summary>
    Private _program As ACCProgram
    ''' <summary>
    ''' The sensor input is 1-based: DataStatus maps it to Sensors(SensorInput - 1), so input 1 is
    ''' the first sensor.
    ''' </summary>
    Private _ID As Integer, _sensorInput As Int16

    ''' <summary>
    ''' Backing field for SiteResponse; unlike the other response setters, changing it never marks
    ''' the object Changed.
    ''' </summary>
    Private _sideResp As IMMSEnums.eACCSensorResponse = IMMSEnums.eACCSensorResponse.Ignore

    ''' <summary>
    ''' One backing field shared by ProgramResponse and ControllerResponse, so both properties
    ''' always read the same value; they differ only in the side effects of setting.
    ''' </summary>
    Private _Respresponse As IMMSEnums.eACCSensorResponse = IMMSEnums.eACCSensorResponse.Ignore
    ''' <summary>
    ''' Shared by every instance, not held per object.
    ''' </summary>
    Private Shared _MainDBStatus As New ControllerEmulation.SharedLib.LoadStatusManager
#End Region

    Public Shared Property MainDBStatus() As ControllerEmulation.SharedLib.LoadStatusManager
        Get
            Return _MainDBStatus
        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.LoadStatusManager)
            _MainDBStatus = Value
        End Set
    End Property

#Region " Properties "
    ''' <summary>
    ''' Starts True and is set back to True whenever ProgramResponse changes outside loading; Clone
    ''' copies it from the source after its property pass.
    ''' </summary>
    Protected _sendSensorOperation As Boolean = True
    Public Property SendSensorOperation() As Boolean
        Get
            Return _sendSensorOperation
        End Get
        Set(ByVal Value As Boolean)
            _sendSensorOperation = Value
            ' Writes the status field directly, so IsNewstatusValid is not consulted and the
            ' sensor and site are not marked Changed as the DataStatus setter would do.
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then m_DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Changed
        End Set
    End Property

    Public Property SiteResponse() As IMMSEnums.eACCSensorResponse
        Get
            Return _sideResp
        End Get
        Set(ByVal Value As IMMSEnums.eACCSensorResponse)
            _sideResp = Value
        End Set
    End Property

    Public Property ProgramResponse() As IMMSEnums.eACCSensorResponse
        Get
            Return _Respresponse
        End Get
        Set(ByVal Value As IMMSEnums.eACCSensorResponse)
            _Respresponse = Value
            ' During a load the value is stored without side effects, so freshly read responses do
            ' not show up as edits or re-arm sending.
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                m_DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Changed
                ' A changed program response re-arms the send flag; ControllerResponse writes the
                ' same field but leaves the flag alone.
                _sendSensorOperation = True
            End If
        End Set
    End Property
    Private _localID As Int16
    Public Property LocalID() As Int16
        Get
            Return _localID
        End Get
        Set(ByVal Value As Int16)
            _localID = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property

    Public Property SensorInput() As Int16
        Get
            Return _sensorInput
        End Get
        Set(ByVal Value As Int16)
            _sensorInput = Value
        End Set
    End Property

    Public ReadOnly Property ControllerID() As Integer
        Get
            ' Any failure along Program.Controller, such as Program not yet assigned, yields -1
            ' instead of an exception.
            Try
                Return Program.Controller.ControllerID
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

    Public Property Program() As ACCProgram
        Get
            Return _program
        End Get
        Set(ByVal Value As ACCProgram)
            _program = Value
        End Set
    End Property

    Public ReadOnly Property ProgramID() As Integer
        Get
            ' Returns -1 for a response with no program, matching ControllerID's fallback.
            If Not Program Is Nothing Then
                Return Program.ProgramID
            Else
                Return -1
            End If

        End Get
    End Property

    ''' <summary>
    ''' Alias of ProgramResponse over the same field. Setting it outside loading marks the object
    ''' Changed, but unlike ProgramResponse it does not set the send flag back to True.
    ''' </summary>
    Public Property ControllerResponse() As IMMSEnums.eACCSensorResponse
        Get
            Return _Respresponse
        End Get
        Set(ByVal Value As IMMSEnums.eACCSensorResponse)
            _Respresponse = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                m_DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Changed
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Sets the status with no validation and no propagation to the sensor or site; use the
    ''' DataStatus property when those are wanted.
    ''' </summary>
    Public Sub SetDataStatus(ByVal ds As ControllerEmulation.SharedLib.DataStatus_e)
        m_DataStatus = ds
    End Sub

    ''' <summary>
    ''' Starts as Deleted. A new response becomes Changed when ProgramResponse or ControllerResponse
    ''' is set outside loading, as the collection does with Ignore when creating defaults.
    ''' </summary>
    Private m_DataStatus As ControllerEmulation.SharedLib.DataStatus_e = ControllerEmulation.SharedLib.DataStatus_e.Deleted
    Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get
            Return m_DataStatus
        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)
            ' IMMSTools.IsNewstatusValid decides from the old and new status whether the move is
            ' allowed; a refused value leaves the status untouched without any signal.
            If IMMSTools.IsNewstatusValid(m_DataStatus, Value) Then
                m_DataStatus = Value
                ' Only a move to Changed propagates. With SensorInput 3 it marks
                ' Program.Controller.Sensors(2) and the site's system Changed. Program and its
                ' controller must be set and SensorInput must be at least 1, or this throws.
                If m_DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Changed Then
                    Program.Controller.Sensors(SensorInput - 1).DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Changed
                    Program.Controller.Site.System.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Changed
                End If
            End If

        End Set
    End Property
    Public Shadows Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function
    Public Shadows Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB
        Return Nothing
    End Function

    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Try
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds a copy through the default constructor, then copies public fields and public
    ''' properties by reflection. Values whose type implements ICloneable are cloned; others are
    ''' copied as they are. List or dictionary contents are then replaced element by element with
    ''' clones.
    ''' </summary>
    Public Overloads Function Clone() As Object Implements ICloneable.Clone
        ' Any exception that escapes the inner handlers lands in the empty Catch at the end, and
        ' the function then returns Nothing.
        Try

            'Create new instance of same object using default constructor
            Dim newObject As Object = Activator.CreateInstance(Me.GetType)
            'Loop through each field in current objects
            Dim index As Integer = 0
            ' Both arrays come from the same runtime type, so entries are paired by position
            ' through index. GetFields() with no arguments returns public fields only, and every
            ' field declared in this class is Private or Protected, so the loop finds none of
            ' them.
            Dim targetFields() As System.Reflection.FieldInfo = newObject.GetType.GetFields
            For Each currentField As System.Reflection.FieldInfo In Me.GetType.GetFields
                ' A null value in a field of cloneable type makes Clone() throw; the exception
                ' goes to the handler and the loop carries on with the next field.
                Dim interfaceType As Type = currentField.FieldType.GetInterface("ICloneable", True)
                If Not interfaceType Is Nothing Then
                    Dim cloneableObject As ICloneable = CType(currentField.GetValue(Me), ICloneable)
                    Try
                        targetFields(index).SetValue(newObject, cloneableObject.Clone())
                    Catch ex As Exception
                        Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        handleEx.HandleException(ex, True)
                    End Try
                Else
                    Try
                        targetFields(index).SetValue(newObject, currentField.GetValue(Me))
                    Catch ex As Exception
                        Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        handleEx.HandleException(ex, True)
                    End Try
                End If
                ' Runs after the field value has already been copied. For an IList the target's
                ' items are overwritten by position, for an IDictionary by key, each with a clone
                ' of the source element; non-cloneable elements keep what the target already
                ' holds.
                interfaceType = currentField.FieldType.GetInterface("IEnumerable", True)
                If Not interfaceType Is Nothing Then
                    'Check if source object is a list
                    Dim targetEnumerable As System.Collections.IEnumerable = CType(currentField.GetValue(Me), System.Collections.IEnumerable)
                    Dim targetIsList As Type = targetFields(index).FieldType.GetInterface("IList", True)
                    Dim targetIsDictionary As Type = targetFields(index).FieldType.GetInterface("IDictionary", True)
                    Dim objectIndex As Integer = 0
                    If Not targetIsList Is Nothing Then
                        Dim targetList As System.Collections.IList = CType(targetFields(index).GetValue(newObject), System.Collections.IList)
                        For Each listObject As Object In targetEnumerable
                            interfaceType = listObject.GetType.GetInterface("ICloneable", True)
                            If Not interfaceType Is Nothing Then
                                Dim listCloneableObject As ICloneable = CType(listObject, ICloneable)
                                ' Assumes the target list already holds at least as many items as
                                ' the source enumerates, since items are set by position rather
                                ' than added.
                                targetList.Item(objectIndex) = listCloneableObject.Clone()
                            End If
                            objectIndex = objectIndex + 1
                        Next
                    ElseIf Not targetIsDictionary Is Nothing Then
                        Dim targetDictionary As System.Collections.IDictionary = CType(targetFields(index).GetValue(newObject), System.Collections.IDictionary)
                        objectIndex = 0
                        For Each dicObject As System.Collections.DictionaryEntry In targetEnumerable
                            interfaceType = dicObject.Value.GetType.GetInterface("ICloneable", True)
                            If Not interfaceType Is Nothing Then
                                Dim dicCloneableObject As ICloneable = CType(dicObject.Value, ICloneable)
                                targetDictionary(dicObject.Key) = dicCloneableObject.Clone()
                            End If
                            objectIndex = objectIndex + 1
                        Next
                    End If
                End If
                index = index + 1
            Next

            'Loop through all properties
            Try

                ' GetProperties() returns public properties, including the Shared MainDBStatus and
                ' the read-only ControllerID and ProgramID; the CanWrite checks skip the read-only
                ' ones.
                Dim targetProperties() As System.Reflection.PropertyInfo = newObject.GetType.GetProperties
                index = 0
                For Each currentProperty As System.Reflection.PropertyInfo In Me.GetType.GetProperties
                    ' Item is skipped because an indexed property cannot be read or written with a
                    ' Nothing index array.
                    If Not currentProperty.Name = "Item" Then
                        Dim interfaceType As Type = currentProperty.PropertyType.GetInterface("ICloneable", True)
                        If Not interfaceType Is Nothing Then
                            Dim cloneableObject As ICloneable = CType(currentProperty.GetValue(Me, Nothing), ICloneable)
                            If currentProperty.CanWrite Then
                                Try
                                    targetProperties(index).SetValue(newObject, cloneableObject.Clone(), Nothing)
                                Catch ex As Exception
                                    Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    handleEx.HandleException(ex, True)
                                End Try
                            End If
                        ElseIf currentProperty.CanWrite Then
                            ' DataStatus is writable too, so its validating setter runs on the
                            ' clone and, for Changed, reaches Program.Controller; a failure there
                            ' goes to the handler without stopping the pass.
                            Try
                                ' Goes through the public setter, so setter side effects, such as
                                ' marking Changed when not loading, apply to the clone. The send
                                ' flag and status are copied back from the source after this pass.
                                targetProperties(index).SetValue(newObject, currentProperty.GetValue(Me, Nothing), Nothing)
                            Catch ex As Exception
                                Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                handleEx.HandleException(ex, True)
                            End Try
                        End If
                        interfaceType = currentProperty.PropertyType.GetInterface("IEnumerable", True)
                        If Not interfaceType Is Nothing Then
                            'Check if source object is a list
                            Dim targetEnumerable As System.Collections.IEnumerable = CType(currentProperty.GetValue(Me, Nothing), System.Collections.IEnumerable)
                            Dim targetIsList As Type = targetProperties(index).PropertyType.GetInterface("IList", True)
                            Dim targetIsDictionary As Type = targetProperties(index).PropertyType.GetInterface("IDictionary", True)
                            Dim objectIndex As Integer = 0
                            If Not targetIsList Is Nothing Then
                                Dim targetList As System.Collections.IList = CType(targetProperties(index).GetValue(newObject, Nothing), System.Collections.IList)
                                For Each listObject As Object In targetEnumerable
                                    interfaceType = listObject.GetType.GetInterface("ICloneable", True)
                                    If Not interfaceType Is Nothing Then
                                        Dim listCloneableObject As ICloneable = CType(listObject, ICloneable)
                                        targetList.Item(objectIndex) = listCloneableObject.Clone()
                                    End If
                                    objectIndex = objectIndex + 1
                                Next
                            ElseIf Not targetIsDictionary Is Nothing Then
                                Dim targetDictionary As System.Collections.IDictionary = CType(targetProperties(index).GetValue(newObject, Nothing), System.Collections.IDictionary)
                                objectIndex = 0
                                For Each dicObject As System.Collections.DictionaryEntry In targetEnumerable
                                    interfaceType = dicObject.Value.GetType.GetInterface("ICloneable", True)
                                    If Not interfaceType Is Nothing Then
                                        Dim dicCloneableObject As ICloneable = CType(dicObject.Value, ICloneable)
                                        targetDictionary(dicObject.Key) = dicCloneableObject.Clone()
                                    End If
                                    objectIndex = objectIndex + 1
                                Next
                            End If
                        End If
                    End If
                    ' Advanced for every property, skipped ones included, to keep the position
                    ' pairing with targetProperties.
                    index = index + 1
                Next
            Catch ex As Exception
                ' A failure outside the per-property Try blocks ends the whole property pass; the
                ' clone keeps whatever was copied up to that point.
                Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                handleEx.HandleException(ex, True)
            End Try

            Dim copy As ACCSensorResponse = CType(newObject, ACCSensorResponse)
            ' Overwrites whatever the setters did to the clone during the property pass, so the
            ' copy has exactly the source's send flag and status, with IsNewstatusValid bypassed.
            copy._sendSensorOperation = _sendSensorOperation
            copy.m_DataStatus = m_DataStatus

            'Return clone
            Return newObject
        Catch ex As Exception
        End Try
    End Function
End Class

''' <summary>
''' Holds the responses of a single sensor, one per program, together with that sensor and its
''' controller; the items live in CollectionBase's InnerList.
''' </summary>
<Serializable()> _
Public Class ACCSensorResponses
    Inherits System.Collections.CollectionBase
    Implements ICloneable

    ''' <summary>
    ''' Supplies SensorNumber for each response created here, so it must be set before
    ''' CreateDefaultSRS or CreateSRSs add anything.
    ''' </summary>
    Private _sensor As SensorACC
    Private _controller As ACCController

    Public Property Sensor() As SensorACC
        Get
            Return _sensor
        End Get
        Set(ByVal Value As SensorACC)
            _sensor = Value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing unless the collection is empty and a controller is set, so repeated calls never
    ''' duplicate responses. With three programs it adds responses with LocalID 1, 2 and 3, bound to
    ''' ProgramsList(0), (1) and (2); their ID stays 0.
    ''' </summary>
    Public Sub CreateDefaultSRS()
        If InnerList.Count <> 0 Then
            Exit Sub
        End If
        If _controller Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer
        ' The bound is the program count, so an empty ProgramsList adds nothing.
        For i = 1 To _controller.ProgramsList.Count
            Dim aSrs As New ACCSensorResponse
            aSrs.LocalID = i
            ' Setting Ignore on a new object outside loading marks it Changed and sets its send
            ' flag, so defaults count as pending edits.
            aSrs.ProgramResponse = IMMSEnums.eACCSensorResponse.Ignore
            aSrs.Program = CType(_controller.ProgramsList(i - 1), ACCProgram)
            aSrs.SensorInput = Sensor.SensorNumber
            ' Resolves to this class's add, which appends straight to InnerList.
            Add(aSrs)
        Next
    End Sub

    ''' <summary>
    ''' Creates exactly six responses, for indexes 1 to 6, with consecutive IDs taken from the
    ''' caller's counter. The counter is passed ByRef and left one past the last ID used: starting
    ''' at 10, IDs 10 to 15 are assigned and the caller's counter ends at 16. ProgramsList must hold
    ''' at least six programs.
    ''' </summary>
    Private Sub CreateSRSs(ByRef ID As Integer)
        If InnerList.Count = 0 Then
            Dim i As Integer
            For i = 1 To 6
                Dim aSrs As New ACCSensorResponse
                ' Without a controller every pass is skipped, so the collection stays empty and
                ' the caller's counter is not advanced.
                If _controller Is Nothing Then
                    Continue For
                End If
                aSrs.LocalID = i
                aSrs.ProgramResponse = IMMSEnums.eACCSensorResponse.Ignore
                aSrs.Program = CType(_controller.ProgramsList(i - 1), ACCProgram)
                aSrs.ID = ID
                aSrs.SensorInput = Sensor.SensorNumber
                ID = ID + 1
                Add(aSrs)
            Next
        End If
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property Controller() As ACCController
        Get
            Return _controller
        End Get
        Set(ByVal Value As ACCController)
            _controller = Value
        End Set
    End Property

    ''' <summary>
    ''' The default -1 means no responses are created. Any other value seeds CreateSRSs, and because
    ''' the argument is ByRef the caller's counter advances by six when a controller is given; sen
    ''' must then be set.
    ''' </summary>
    Public Sub New(ByVal ctlr As ACCController, ByVal sen As SensorACC, Optional ByRef nextSRSID As Integer = -1)
        _controller = ctlr
        _sensor = sen
        If nextSRSID <> -1 Then
            CreateSRSs(nextSRSID)

        End If
    End Sub

    ''' <summary>
    ''' The getter returns Nothing for an out-of-range index or any other failure; the setter has no
    ''' such guard and throws.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As ACCSensorResponse
        Get
            Try
                Return CType(MyBase.InnerList(index), ACCSensorResponse)

            Catch ex As Exception
                Return Nothing
            End Try

        End Get
        Set(ByVal Value As ACCSensorResponse)
            MyBase.InnerList(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes InnerList directly, so CollectionBase's OnInsert and OnInsertComplete hooks do not
    ''' run.
    ''' </summary>
    Public Overloads Sub add(ByVal srs As ACCSensorResponse)
        MyBase.InnerList.Add(srs)
    End Sub
    ''' <summary>
    ''' Also bypasses CollectionBase's remove hooks; removing an item that is not present leaves the
    ''' list unchanged.
    ''' </summary>
    Public Overloads Sub Remove(ByVal srs As ACCSensorResponse)
        MyBase.InnerList.Remove(srs)
    End Sub

    ''' <summary>
    ''' Uses the same reflection scheme as ACCSensorResponse.Clone. The items are not reached by it,
    ''' since InnerList is not a public property, so they are deep-copied afterwards.
    ''' </summary>
    Public Overloads Function Clone() As Object Implements ICloneable.Clone
        Try

            'Create new instance of same object using default constructor
            Dim newObject As Object = Activator.CreateInstance(Me.GetType)
            'Loop through each field in current objects
            Dim index As Integer = 0
            ' The fields declared in this class are private, so this pass finds none of them.
            Dim targetFields() As System.Reflection.FieldInfo = newObject.GetType.GetFields
            For Each currentField As System.Reflection.FieldInfo In Me.GetType.GetFields
                Dim interfaceType As Type = currentField.FieldType.GetInterface("ICloneable", True)
                If Not interfaceType Is Nothing Then
                    Dim cloneableObject As ICloneable = CType(currentField.GetValue(Me), ICloneable)
                    Try
                        targetFields(index).SetValue(newObject, cloneableObject.Clone())
                    Catch ex As Exception
                        Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        handleEx.HandleException(ex, True)
                    End Try
                Else
                    Try
                        targetFields(index).SetValue(newObject, currentField.GetValue(Me))
                    Catch ex As Exception
                        Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        handleEx.HandleException(ex, True)
                    End Try
                End If
                interfaceType = currentField.FieldType.GetInterface("IEnumerable", True)
                If Not interfaceType Is Nothing Then
                    'Check if source object is a list
                    Dim targetEnumerable As System.Collections.IEnumerable = CType(currentField.GetValue(Me), System.Collections.IEnumerable)
                    Dim targetIsList As Type = targetFields(index).FieldType.GetInterface("IList", True)
                    Dim targetIsDictionary As Type = targetFields(index).FieldType.GetInterface("IDictionary", True)
                    Dim objectIndex As Integer = 0
                    If Not targetIsList Is Nothing Then
                        Dim targetList As System.Collections.IList = CType(targetFields(index).GetValue(newObject), System.Collections.IList)
                        For Each listObject As Object In targetEnumerable
                            interfaceType = listObject.GetType.GetInterface("ICloneable", True)
                            If Not interfaceType Is Nothing Then
                                Dim listCloneableObject As ICloneable = CType(listObject, ICloneable)
                                targetList.Item(objectIndex) = listCloneableObject.Clone()
                            End If
                            objectIndex = objectIndex + 1
                        Next
                    ElseIf Not targetIsDictionary Is Nothing Then
                        Dim targetDictionary As System.Collections.IDictionary = CType(targetFields(index).GetValue(newObject), System.Collections.IDictionary)
                        objectIndex = 0
                        For Each dicObject As System.Collections.DictionaryEntry In targetEnumerable
                            interfaceType = dicObject.Value.GetType.GetInterface("ICloneable", True)
                            If Not interfaceType Is Nothing Then
                                Dim dicCloneableObject As ICloneable = CType(dicObject.Value, ICloneable)
                                targetDictionary(dicObject.Key) = dicCloneableObject.Clone()
                            End If
                            objectIndex = objectIndex + 1
                        Next
                    End If
                End If
                index = index + 1
            Next

            'Loop through all properties
            Try

                ' The public properties here include Sensor and Controller, which are copied as
                ' references unless their types implement ICloneable, plus the read-only Count,
                ' which CanWrite excludes.
                Dim targetProperties() As System.Reflection.PropertyInfo = newObject.GetType.GetProperties
                index = 0
                For Each currentProperty As System.Reflection.PropertyInfo In Me.GetType.GetProperties
                    If Not currentProperty.Name = "Item" Then
                        Dim interfaceType As Type = currentProperty.PropertyType.GetInterface("ICloneable", True)
                        If Not interfaceType Is Nothing Then
                            Dim cloneableObject As ICloneable = CType(currentProperty.GetValue(Me, Nothing), ICloneable)
                            If currentProperty.CanWrite Then
                                Try
                                    targetProperties(index).SetValue(newObject, cloneableObject.Clone(), Nothing)
                                Catch ex As Exception
                                    Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    handleEx.HandleException(ex, True)
                                End Try
                            End If
                        ElseIf currentProperty.CanWrite Then
                            Try
                                targetProperties(index).SetValue(newObject, currentProperty.GetValue(Me, Nothing), Nothing)
                            Catch ex As Exception
                                Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                handleEx.HandleException(ex, True)
                            End Try
                        End If
                        interfaceType = currentProperty.PropertyType.GetInterface("IEnumerable", True)
                        If Not interfaceType Is Nothing Then
                            'Check if source object is a list
                            Dim targetEnumerable As System.Collections.IEnumerable = CType(currentProperty.GetValue(Me, Nothing), System.Collections.IEnumerable)
                            Dim targetIsList As Type = targetProperties(index).PropertyType.GetInterface("IList", True)
                            Dim targetIsDictionary As Type = targetProperties(index).PropertyType.GetInterface("IDictionary", True)
                            Dim objectIndex As Integer = 0
                            If Not targetIsList Is Nothing Then
                                Dim targetList As System.Collections.IList = CType(targetProperties(index).GetValue(newObject, Nothing), System.Collections.IList)
                                For Each listObject As Object In targetEnumerable
                                    interfaceType = listObject.GetType.GetInterface("ICloneable", True)
                                    If Not interfaceType Is Nothing Then
                                        Dim listCloneableObject As ICloneable = CType(listObject, ICloneable)
                                        targetList.Item(objectIndex) = listCloneableObject.Clone()
                                    End If
                                    objectIndex = objectIndex + 1
                                Next
                            ElseIf Not targetIsDictionary Is Nothing Then
                                Dim targetDictionary As System.Collections.IDictionary = CType(targetProperties(index).GetValue(newObject, Nothing), System.Collections.IDictionary)
                                objectIndex = 0
                                For Each dicObject As System.Collections.DictionaryEntry In targetEnumerable
                                    interfaceType = dicObject.Value.GetType.GetInterface("ICloneable", True)
                                    If Not interfaceType Is Nothing Then
                                        Dim dicCloneableObject As ICloneable = CType(dicObject.Value, ICloneable)
                                        targetDictionary(dicObject.Key) = dicCloneableObject.Clone()
                                    End If
                                    objectIndex = objectIndex + 1
                                Next
                            End If
                        End If
                    End If
                    index = index + 1
                Next
            Catch ex As Exception
                Dim handleEx As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                handleEx.HandleException(ex, True)
            End Try

            Dim copy As ACCSensorResponses = CType(newObject, ACCSensorResponses)
            ' The default constructor leaves the copy empty, so each source response is cloned and
            ' appended once, giving the copy the same count and order. A response whose Clone
            ' fails contributes Nothing.
            For Each srs As ACCSensorResponse In MyBase.InnerList
                copy.add(CType(srs.Clone(), ACCSensorResponse))
            Next

            'Return clone
            Return newObject
        Catch ex As Exception
        End Try
    End Function
End Class
End Namespace
