' Holds controller data read back from a device: a sensor dictionary keyed by address plus port
' letter, a wrapper around the event-mode globals, and a controller subclass that carries raw
' record lists. The sensor manager's Add skips sensors with address 0 or no port and refuses
' duplicate keys. Its Remove rebuilds the same composed key, so the two must form keys
' identically. Both cloneable classes copy themselves by reflection: they create a new instance of
' the runtime type, copy or clone its public fields, then do the same for public properties other
' than the indexer. List items and dictionary values are cloned where they implement ICloneable.
' The retrieved-controller class keeps a reference to another controller alongside its raw lists.
Imports AccServerCore.AccCoreFramework
Imports L337Toolkit
Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports GenericCommManager.GenericCommManager

Namespace CoreFramework

#Region " Decoder and Port Address Manager "

    ''' <summary>
    ''' Keys are the sensor address followed directly by its port letter, so address 12 with port B
    ''' gives "12B". A stored sensor's key must match this form for Remove to find it.
    ''' </summary>
    <Serializable()> _
    Public Class ACCDecoderPortAddressMGR
        Inherits Dictionary(Of String, ControllerEmulation.SharedLib.IACCSensor)
        Implements ICloneable

#Region " Add "

        ''' <summary>
        ''' Returns True both when the sensor is stored and when it is deliberately skipped, so
        ''' False means only that another sensor already holds the same address-and-port key.
        ''' </summary>
        Overloads Function Add(ByVal obj As ControllerEmulation.SharedLib.IACCSensor) As Boolean
            ' If OK then just add and go back
            If obj.Address = 0 Then
                ' Address 0 is treated as unassigned: nothing is stored, yet the call still counts
                ' as a success.
                Return True
            End If

            ' If port is not set just go on
            If obj.PortNotSet = True Then Return True

            ' Form key
            Dim key As String = obj.Address & obj.PortLetter

            ' The ContainsKey check keeps the base Dictionary.Add from throwing on a duplicate
            ' key. The first sensor registered for a key wins and later ones are rejected.
            If ContainsKey(key) = False Then
                ' This two-argument call resolves to the inherited Dictionary.Add, not to this
                ' overload, so it stores the entry directly without repeating the checks above.
                Add(key, obj)
                Return True
            End If

            Return False
        End Function
#End Region

#Region " Remove "

        ''' <summary>
        ''' Builds the key the same way as Add but without the address-0 and port-not-set checks.
        ''' Sensors that Add skipped have no entry unless one was stored under that key another way,
        ''' so they return False.
        ''' </summary>
        Overloads Function Remove(ByVal obj As ControllerEmulation.SharedLib.IACCSensor) As Boolean
            ' Form key
            Dim key As String = obj.Address & obj.PortLetter

            ' Check for key and remove
            If ContainsKey(key) Then
                ' Remove from dictionary
                Remove(key)
                ' The entry is found only by key, so any sensor stored under the same address and
                ' port is taken out, even if it is a different object from obj.
                Return True
            End If

            ' Not removed
            Return False
        End Function

#End Region

#Region " Clone "

        '
        'Clone object
        '
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Activator.CreateInstance needs a parameterless constructor on the runtime type. Any
            ' exception escaping the inner handlers is swallowed by the outer Catch, and the
            ' function then ends without a Return, so the caller receives Nothing instead of a
            ' clone.
            Try
                'Create a new object of same type and declare clone varaible
                Dim _obj As Object = Activator.CreateInstance(Me.GetType())
                ' Copy the keyed sensor entries, which live in the base dictionary's own storage.
                Dim _dictClone As ACCDecoderPortAddressMGR = CType(_obj, ACCDecoderPortAddressMGR)
                ' Entries are added with the same key and the same sensor reference; the sensors
                ' themselves are not cloned, so the original and the clone share sensor objects.
                For Each _entry As KeyValuePair(Of String, ControllerEmulation.SharedLib.IACCSensor) In Me
                    _dictClone.Add(_entry.Key, _entry.Value)
                Next
                ' _counter indexes _membersClone in step with the For Each over _members. Both
                ' arrays come from the same runtime type, so the same index names the same field
                ' in each.
                Dim _counter As Integer = 0

                'Get the memberInfo of the current object and clone onject
                Dim _membersClone() As Reflection.FieldInfo = _obj.GetType().GetFields()
                ' GetFields with no binding flags returns only public fields. Private state
                ' declared here or inherited from Dictionary is not visited by this loop, which is
                ' why the entries are copied separately above.
                Dim _members() As Reflection.FieldInfo = Me.GetType().GetFields()

                'Implement membervariable to be extract for cloning
                For Each _meminfo As System.Reflection.FieldInfo In _members
                    'Extract the ICloneable interface
                    Dim _iclmem As Type = _meminfo.FieldType.GetInterface("ICloneable", True)

                    'Execute this is array 
                    If Not _iclmem Is Nothing Then
                        'Since value is array, it is cloneable
                        Dim _values As ICloneable = CType(_meminfo.GetValue(Me), ICloneable)

                        'Copy value to cloned object
                        Try
                            ' If the field holds Nothing, the Clone call raises an exception that
                            ' the handler below reports, and the clone's field keeps the value the
                            ' constructor gave it.
                            _membersClone(_counter).SetValue(_obj, _values.Clone())

                        Catch ex As Exception
                            'Report unexpect exception information
                            Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                            ' Reporting happens per field, so one failing field does not stop the
                            ' remaining fields from being copied.
                            handler.HandleException(ex, True)
                        End Try

                    Else
                        ' Values that are not ICloneable are assigned as they are: value types are
                        ' copied, while reference types end up shared between the original and the
                        ' clone.
                        Try
                            'Assign value by copy
                            _membersClone(_counter).SetValue(_obj, _meminfo.GetValue(Me))

                        Catch ex As Exception
                            'Report unexpect error information
                            Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                            handler.HandleException(ex, True)
                        End Try

                    End If

                    'Check for cloning on IEnumerable
                    Dim _ienummeminfo As Type = _meminfo.FieldType.GetInterface("IEnumerable", True)

                    'if is equal nothing not IEnumerable use IList [ use IDictionary ]
                    If Not _ienummeminfo Is Nothing Then
                        ' The items are read from the original, while the target collection below
                        ' is read from the clone. By now the clone holds either a Clone of the
                        ' original collection or the very same reference.
                        Dim _enumvalues As IEnumerable = CType(_meminfo.GetValue(Me), IEnumerable)
                        Dim _ilist As Type = _membersClone(_counter).FieldType.GetInterface("IList", True)
                        Dim _idic As Type = _membersClone(_counter).FieldType.GetInterface("IDictionary", True)
                        Dim _counter2 As Integer = 0

                        ' Select if is IList ? [ IDictionary ]
                        If Not _ilist Is Nothing Then

                            ' Items are written back by position, counting from 0 in the order the
                            ' original enumerates them. An element that is not ICloneable keeps
                            ' whatever the clone's list already holds at that position.
                            Dim _arraylist As IList = CType(_membersClone(_counter).GetValue(_obj), IList)

                            For Each _iclobj As Object In _enumvalues
                                'is the member ICloneable ?
                                Dim ilcl As Type = _iclobj.GetType().GetInterface("ICloneable", True)

                                If Not ilcl Is Nothing Then
                                    Dim clval As ICloneable = CType(_iclobj, ICloneable)
                                    _arraylist(_counter2) = clval.Clone()
                                End If

                                _counter2 = _counter2 + 1
                            Next

                        ElseIf Not _idic Is Nothing Then

                            ' Dictionary values are replaced by key and the keys themselves are
                            ' never cloned. The IDictionary Item setter adds the key if the
                            ' clone's dictionary lacks it.
                            Dim _dictionary As IDictionary = CType(_membersClone(_counter).GetValue(_obj), IDictionary)
                            Dim _counter3 As Integer = 0

                            For Each de As DictionaryEntry In _enumvalues
                                Dim _icldic As Type = de.Value.GetType().GetInterface("ICloneable", True)

                                If Not _icldic Is Nothing Then
                                    Dim _icoa As ICloneable = CType(de.Value, ICloneable)
                                    _dictionary.Item(de.Key) = _icoa.Clone()
                                End If

                                _counter3 = _counter3 + 1
                            Next

                        End If

                    End If

                    ' Advanced for every field, cloneable or not, so the index stays aligned with
                    ' _members.
                    _counter = _counter + 1
                Next

                ' handle any properties
                Try
                    ' Properties are paired with the clone by index in the same way as fields,
                    ' using _counter reset to 0.
                    Dim _properties() As Reflection.PropertyInfo = _obj.GetType().GetProperties()
                    _counter = 0
                    For Each _propinfo As Reflection.PropertyInfo In Me.GetType().GetProperties()
                        ' Item is the dictionary indexer and needs an index argument, so the get
                        ' and set calls below, which pass Nothing for indexes, cannot apply to it.
                        If _propinfo.Name <> "Item" Then
                            Dim icl As Type = _propinfo.PropertyType.GetInterface("ICloneable", True)
                            If Not icl Is Nothing Then
                                ' If the getter returns Nothing, clble is Nothing and the Clone
                                ' call below throws inside its Try, where it is reported.
                                Dim clble As ICloneable = CType(_propinfo.GetValue(Me, Nothing), ICloneable)
                                ' Read-only properties such as Count, Keys and Values are never
                                ' assigned. Their values on the clone come from the constructor
                                ' and the entries copied at the start.
                                If _propinfo.CanWrite Then
                                    Try
                                        _properties(_counter).SetValue(_obj, clble.Clone(), Nothing)
                                    Catch ex As Exception
                                        ' report exception
                                        Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                                        handler.HandleException(ex, True)
                                    End Try
                                End If
                            Else
                                If _propinfo.CanWrite Then
                                    Try
                                        ' Plain values go through the original's getter and the
                                        ' clone's setter, so any side effects in either run once
                                        ' per property.
                                        _properties(_counter).SetValue(_obj, _propinfo.GetValue(Me, Nothing), Nothing)
                                    Catch ex As Exception
                                        ' report exception
                                        Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                                        handler.HandleException(ex, True)
                                    End Try
                                End If
                            End If
                            ' This runs even for read-only properties, so an enumerable that the
                            ' clone's constructor created can still receive cloned items here.
                            Dim ienum As Type = _propinfo.PropertyType.GetInterface("IEnumerable", True)
                            If Not ienum Is Nothing Then
                                ' If this getter returns Nothing, the For Each below throws into
                                ' the outer Catch and ends the property pass early. Properties
                                ' already copied stay copied and the clone is still returned.
                                Dim ienumvalue As IEnumerable = CType(_propinfo.GetValue(Me, Nothing), IEnumerable)
                                ' The inherited Keys and Values collections implement neither
                                ' IList nor IDictionary, so neither branch runs for them.
                                Dim ilist As Type = _properties(_counter).PropertyType.GetInterface("IList", True)
                                Dim idic As Type = _properties(_counter).PropertyType.GetInterface("IDictionary", True)
                                Dim _counter2 As Integer = 0
                                If Not ilist Is Nothing Then
                                    Dim arrlist As IList = CType(_properties(_counter).GetValue(_obj, Nothing), IList)
                                    For Each enumobj As Object In ienumvalue
                                        Dim _icl As Type = enumobj.GetType().GetInterface("ICloneable", True)
                                        If Not _icl Is Nothing Then
                                            Dim clbl As ICloneable = CType(enumobj, ICloneable)
                                            arrlist(_counter2) = clbl.Clone()
                                        End If
                                        _counter2 = _counter2 + 1
                                    Next
                                ElseIf Not idic Is Nothing Then
                                    Dim dictionary As IDictionary = CType(_properties(_counter).GetValue(_obj, Nothing), IDictionary)
                                    Dim _counter3 As Integer = 0
                                    For Each de As DictionaryEntry In ienumvalue
                                        Dim dicl As Type = de.Value.GetType().GetInterface("ICloneable", True)
                                        If Not dicl Is Nothing Then
                                            Dim cd As ICloneable = CType(de.Value, ICloneable)
                                            dictionary.Item(de.Key) = cd.Clone
                                        End If
                                        _counter3 = _counter3 + 1
                                    Next
                                End If
                            End If

                        End If
                        ' Incremented outside the Item test, so a skipped property still advances
                        ' the pairing index.
                        _counter = _counter + 1
                    Next
                Catch ex As Exception
                    ' Report exception
                    Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                    ' Reported once for the whole property pass; the clone built up to the failure
                    ' is still returned below.
                    handler.HandleException(ex, True)
                End Try

                'return clone
                Return _obj

            Catch ex As Exception

            End Try
        End Function
#End Region

    End Class
#End Region

#Region " Controller Globals Wrapper "

    ''' <summary>
    ''' Stores a Boolean and an event-mode globals value behind public properties. The class never
    ''' sets either itself, so Retrieved stays False until a caller assigns it.
    ''' </summary>
    <Serializable()> _
    Public Class ControllerGlobalsWrapper
        Implements ICloneable

#Region " Class Members "

        Private _retrieved As Boolean
        Private _globals As structEventModeGlobals       'globals
#End Region

#Region " Properties "

        Public Property Retrieved() As Boolean
            Get
                Return _retrieved
            End Get
            Set(ByVal value As Boolean)
                _retrieved = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored value as it is. Whether callers get a copy or a shared object depends
        ''' on whether structEventModeGlobals is a structure or a class.
        ''' </summary>
        Public Property ControllerGlobals() As structEventModeGlobals
            Get
                Return _globals
            End Get
            Set(ByVal value As structEventModeGlobals)
                _globals = value
            End Set
        End Property
#End Region

#Region " Clone "

        '
        'Clone object
        '
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Uses the same reflection copy as the sensor manager's Clone, including returning
            ' Nothing if an exception escapes the inner handlers.
            Try
                'Create a new object of same type and declare clone varaible
                Dim _obj As Object = Activator.CreateInstance(Me.GetType())
                Dim _counter As Integer = 0

                'Get the memberInfo of the current object and clone onject
                Dim _membersClone() As Reflection.FieldInfo = _obj.GetType().GetFields()
                ' Both fields of this class are Private, so GetFields finds neither of them and
                ' the field pass does nothing here. The copy happens through the Retrieved and
                ' ControllerGlobals properties below.
                Dim _members() As Reflection.FieldInfo = Me.GetType().GetFields()

                'Implement membervariable to be extract for cloning
                For Each _meminfo As System.Reflection.FieldInfo In _members
                    'Extract the ICloneable interface
                    Dim _iclmem As Type = _meminfo.FieldType.GetInterface("ICloneable", True)

                    'Execute this is array 
                    If Not _iclmem Is Nothing Then
                        'Since value is array, it is cloneable
                        Dim _values As ICloneable = CType(_meminfo.GetValue(Me), ICloneable)

                        'Copy value to cloned object
                        Try
                            _membersClone(_counter).SetValue(_obj, _values.Clone())

                        Catch ex As Exception
                            'Report unexpect exception information
                            Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                            handler.HandleException(ex, True)
                        End Try

                    Else
                        Try
                            'Assign value by copy
                            _membersClone(_counter).SetValue(_obj, _meminfo.GetValue(Me))

                        Catch ex As Exception
                            'Report unexpect error information
                            Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                            handler.HandleException(ex, True)
                        End Try

                    End If

                    'Check for cloning on IEnumerable
                    Dim _ienummeminfo As Type = _meminfo.FieldType.GetInterface("IEnumerable", True)

                    'if is equal nothing not IEnumerable use IList [ use IDictionary ]
                    If Not _ienummeminfo Is Nothing Then
                        Dim _enumvalues As IEnumerable = CType(_meminfo.GetValue(Me), IEnumerable)
                        Dim _ilist As Type = _membersClone(_counter).FieldType.GetInterface("IList", True)
                        Dim _idic As Type = _membersClone(_counter).FieldType.GetInterface("IDictionary", True)
                        Dim _counter2 As Integer = 0

                        ' Select if is IList ? [ IDictionary ]
                        If Not _ilist Is Nothing Then

                            Dim _arraylist As IList = CType(_membersClone(_counter).GetValue(_obj), IList)

                            For Each _iclobj As Object In _enumvalues
                                'is the member ICloneable ?
                                Dim ilcl As Type = _iclobj.GetType().GetInterface("ICloneable", True)

                                If Not ilcl Is Nothing Then
                                    Dim clval As ICloneable = CType(_iclobj, ICloneable)
                                    _arraylist(_counter2) = clval.Clone()
                                End If

                                _counter2 = _counter2 + 1
                            Next

                        ElseIf Not _idic Is Nothing Then

                            Dim _dictionary As IDictionary = CType(_membersClone(_counter).GetValue(_obj), IDictionary)
                            Dim _counter3 As Integer = 0

                            For Each de As DictionaryEntry In _enumvalues
                                Dim _icldic As Type = de.Value.GetType().GetInterface("ICloneable", True)

                                If Not _icldic Is Nothing Then
                                    Dim _icoa As ICloneable = CType(de.Value, ICloneable)
                                    _dictionary.Item(de.Key) = _icoa.Clone()
                                End If

                                _counter3 = _counter3 + 1
                            Next

                        End If

                    End If

                    _counter = _counter + 1
                Next

                ' handle any properties
                Try
                    ' Retrieved is a Boolean and is copied by value. ControllerGlobals is cloned
                    ' only if its type implements ICloneable; otherwise it is assigned through its
                    ' setter.
                    Dim _properties() As Reflection.PropertyInfo = _obj.GetType().GetProperties()
                    _counter = 0
                    For Each _propinfo As Reflection.PropertyInfo In Me.GetType().GetProperties()
                        If _propinfo.Name <> "Item" Then
                            Dim icl As Type = _propinfo.PropertyType.GetInterface("ICloneable", True)
                            If Not icl Is Nothing Then
                                Dim clble As ICloneable = CType(_propinfo.GetValue(Me, Nothing), ICloneable)
                                If _propinfo.CanWrite Then
                                    Try
                                        _properties(_counter).SetValue(_obj, clble.Clone(), Nothing)
                                    Catch ex As Exception
                                        ' report exception
                                        Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                                        handler.HandleException(ex, True)
                                    End Try
                                End If
                            Else
                                If _propinfo.CanWrite Then
                                    Try
                                        _properties(_counter).SetValue(_obj, _propinfo.GetValue(Me, Nothing), Nothing)
                                    Catch ex As Exception
                                        ' report exception
                                        Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                                        handler.HandleException(ex, True)
                                    End Try
                                End If
                            End If
                            ' ControllerGlobals enters the list or dictionary handling only if its
                            ' type implements IEnumerable.
                            Dim ienum As Type = _propinfo.PropertyType.GetInterface("IEnumerable", True)
                            If Not ienum Is Nothing Then
                                Dim ienumvalue As IEnumerable = CType(_propinfo.GetValue(Me, Nothing), IEnumerable)
                                Dim ilist As Type = _properties(_counter).PropertyType.GetInterface("IList", True)
                                Dim idic As Type = _properties(_counter).PropertyType.GetInterface("IDictionary", True)
                                Dim _counter2 As Integer = 0
                                If Not ilist Is Nothing Then
                                    Dim arrlist As IList = CType(_properties(_counter).GetValue(_obj, Nothing), IList)
                                    For Each enumobj As Object In ienumvalue
                                        Dim _icl As Type = enumobj.GetType().GetInterface("ICloneable", True)
                                        If Not _icl Is Nothing Then
                                            Dim clbl As ICloneable = CType(enumobj, ICloneable)
                                            arrlist(_counter2) = clbl.Clone()
                                        End If
                                        _counter2 = _counter2 + 1
                                    Next
                                ElseIf Not idic Is Nothing Then
                                    Dim dictionary As IDictionary = CType(_properties(_counter).GetValue(_obj, Nothing), IDictionary)
                                    Dim _counter3 As Integer = 0
                                    For Each de As DictionaryEntry In ienumvalue
                                        Dim dicl As Type = de.Value.GetType().GetInterface("ICloneable", True)
                                        If Not dicl Is Nothing Then
                                            Dim cd As ICloneable = CType(de.Value, ICloneable)
                                            dictionary.Item(de.Key) = cd.Clone
                                        End If
                                        _counter3 = _counter3 + 1
                                    Next
                                End If
                            End If

                        End If
                        _counter = _counter + 1
                    Next
                Catch ex As Exception
                    ' Report exception
                    Dim handler As New UnexpectedExceptionHandler("IMMSSystem")
                    handler.HandleException(ex, True)
                End Try

                'return clone
                Return _obj

            Catch ex As Exception

            End Try
        End Function
#End Region

    End Class
#End Region

#Region " Controller Retrieved Class "

    ''' <summary>
    ''' Extends ACCController with raw record lists, single raw records and a reference to another
    ''' controller. Nothing in this class fills them; they are public for other code to populate and
    ''' read.
    ''' </summary>
    Public Class ACCControllerRetrieved
        Inherits ACCController

#Region " Class Members "

        ''' <summary>
        ''' Kept exactly as given to ReferenceController, with no copy made, so changes made through
        ''' either reference are visible through both.
        ''' </summary>
        Private _refcontroller As ACCController

#End Region

#Region " Public Members "

        ''' <summary>
        ''' These field initializers run on every construction path, right after the base
        ''' constructor returns, so each list starts empty rather than Nothing.
        ''' </summary>
        Public RAW_ContactInfo As New List(Of structContactInformation)
        Public RAW_ProgramNames As New List(Of structProgName)
        Public RAW_StationParameters As New List(Of structStationParameters)
        Public RAW_SSGParameters As New List(Of structSSGParameters)
        Public RAW_PMVOperation As New List(Of structPMVOperation)
        Public RAW_StartTimeOptions As New List(Of structControllerStartTimeOptions)
        Public RAW_FlowSensor As New List(Of structControllerFlowSensor)
        Public RAW_SensorConfiguration As New List(Of structControllerSensorConfiguration)
        Public RAW_SensorOperation As New List(Of structSensorOperation)
        Public RAW_FCPPrograms As New List(Of structFCPProgram)
        Public RAW_Globals As New structEventModeGlobals
        Public RAW_ETUsage As New structETUsageAndAlarmThresholds
        ''' <summary>
        ''' Starts False, and nothing in this class changes it.
        ''' </summary>
        Public StatusOK As Boolean = False

#End Region


#Region " Constructors "


        ''' <summary>
        ''' Both constructors only forward to ACCController, passing the controller type through
        ''' when one is given.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ctlrType As IMMSEnums.ControllerType_e)
            MyBase.New(ctlrType)
        End Sub

#End Region

#Region " Methods "

        Public Sub Reset()

            Try

            Catch ex As Exception
                ' report the exception
            End Try

        End Sub

#End Region

#Region " Properties "
        Public Property ReferenceController() As ACCController
            Get
                Return _refcontroller
            End Get
            Set(ByVal value As ACCController)
                _refcontroller = value
            End Set
        End Property


#End Region

    End Class


#End Region

End Namespace
