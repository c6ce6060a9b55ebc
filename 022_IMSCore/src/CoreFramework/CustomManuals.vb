' Holds the collections and data objects for a controller's sensors, its SSG station groups and
' its custom manuals with their event slots. ACCSensors, SSGs and CustomManualEvents wrap an
' untyped inner list with typed indexers; SSGs keeps LocalID equal to the 1-based position and
' caps the list at 20, and CustomManualEvents caps it at 50. A CustomManual owns its events, and
' CreateCMESlots fills them with 50 empty slots whose event type follows the device later assigned
' to each one. CustomManual and CustomManualEvent each track a DataStatus that WriteToDB uses to
' choose insert, delete or modify, and a change to dirty is passed up to Controller.Site.System.
' Property setters mark an object dirty only while the class's shared LoadStatusManager is not
' loading, so database loading must set IsLoading first or freshly loaded objects would count as
' changed.
Imports System.Data.SqlClient
Imports L337Toolkit
Imports AccServerCore.AccCoreFramework
Imports GenericCommManager.mdlDeclarations
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib

Namespace CoreFramework
#Region "ACC Sensors"

    ''' <summary>
    ''' Typed collection of SensorACC objects on top of CollectionBase, so callers get SensorACC
    ''' back without casting.
    ''' </summary>
    <Serializable()> _
    Public Class ACCSensors
        Inherits CollectionBase

        ''' <summary>
        ''' Reads cast the stored object to SensorACC; an index outside 0 to Count-1 throws from
        ''' InnerList and is not caught here.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As SensorACC
            Get
                Dim HelpItem As SensorACC = CType(InnerList(index), SensorACC)
                Return HelpItem
            End Get
            Set(ByVal Value As SensorACC)
                InnerList(index) = Value
            End Set
        End Property

        Public Sub Add(ByVal obj As SensorACC)
            InnerList.Add(obj)
        End Sub

        Public Sub Remove(ByVal obj As SensorACC)
            InnerList.Remove(obj)
        End Sub

        ''' <summary>
        ''' Linear scan that compares each sensor's SensorID with the given value and stops at the
        ''' first match. An empty list returns False. An exception inside the loop is caught and the
        ''' function then returns the Boolean default, False.
        ''' </summary>
        Public Function SensorByLocalID(ByVal sensorLocalID As Long) As Boolean
            Try
                Dim Controller As ControllerBase
                Dim bFound As Boolean
                Dim sensor As SensorACC
                ' Each element is cast to SensorACC as it is enumerated, so an element of any
                ' other type raises an exception that ends up in the empty Catch.
                For Each sensor In InnerList
                    If sensor.SensorID = sensorLocalID Then
                        bFound = True
                        Exit For
                    End If
                Next
                If (bFound = True) Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception

            End Try
        End Function
    End Class

#End Region

#Region "SSG Devices"

    ''' <summary>
    ''' Collection of SSG devices in which each SSG's LocalID is kept equal to its 1-based position
    ''' in the list, renumbered after every removal.
    ''' </summary>
    <Serializable()> _
    Public Class SSGs
        Inherits StationDevices

        Public Sub New()

        End Sub

        ''' <summary>
        ''' An invalid index returns Nothing instead of throwing, which RemoveAt relies on to do
        ''' nothing for an out-of-range index.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As SSG
            Get
                Try
                    Return CType(InnerList(index), SSG)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
            Set(ByVal Value As SSG)
                InnerList(index) = Value
            End Set
        End Property
#Region "Sub to get an ssg object from collection using its local id, in this case the Id is the index"
        ''' <summary>
        ''' Returns the first SSG whose LocalID equals locID, or Nothing if none matches. Because
        ''' LocalID tracks list position, locID 3 normally finds the element at index 2.
        ''' </summary>
        Public Function GetByLocalID(ByVal locID As Integer) As SSG
            Try
                Dim ssgobj As SSG
                For Each ssgobj In InnerList
                    If locID = ssgobj.LocalID Then
                        Return ssgobj
                    End If
                Next
            Catch ex As Exception
                ' Exceptions are reported through the shared handler and the function then falls
                ' through to return Nothing.
                Dim hndlr As New UnexpectedExceptionHandler("IMMSSystem")
                hndlr.HandleException(ex, True)
            End Try
            Return Nothing
        End Function
#End Region

        Public Sub add(ByVal ssgObj As SSG)

            ' Holds at most 20 SSGs; a 21st add is dropped without any error.
            If InnerList.Count < 20 Then
                ' LocalID is set before the add, so with 3 items present the new SSG gets LocalID
                ' 4, which matches its position after the add.
                ssgObj.LocalID = InnerList.Count + 1
                InnerList.Add(ssgObj)
            End If
        End Sub

        ''' <summary>
        ''' Detaches every station in the group by clearing IsSSGMember, removes the group, and then
        ''' renumbers the rest. Removing the SSG with LocalID 2 out of 4 leaves the groups that had
        ''' 1, 3 and 4 with LocalIDs 1, 2 and 3.
        ''' </summary>
        Public Function remove(ByVal obj As SSG) As Boolean
            ' An SSG can be enumerated as its member stations, each handled as a StationACC.
            For Each s As StationACC In obj
                s.IsSSGMember = False
            Next
            InnerList.Remove(obj)
            Dim numb As Integer
            ' Renumbering in list order restores the rule that LocalID equals the 1-based
            ' position.
            For Each ss As SSG In InnerList
                numb += 1
                ss.LocalID = CShort(numb)
            Next
        End Function

        ''' <summary>
        ''' Same detach, remove and renumber steps as remove, but chosen by zero-based index.
        ''' Looking the group up through Me(iindex) yields Nothing for a bad index, so nothing
        ''' changes.
        ''' </summary>
        Public Function RemoveAt(ByVal iindex As Integer) As Boolean
            Try
                Dim ssgDevice As SSG = Me(iindex)
                If Not ssgDevice Is Nothing Then
                    For Each s As StationACC In ssgDevice
                        s.IsSSGMember = False
                    Next

                    ' The group is removed only after its stations are detached, so no station is
                    ' left marked as a member of a group that is gone.
                    InnerList.RemoveAt(iindex)
                    Dim numb As Integer
                    For Each ss As SSG In InnerList
                        numb += 1
                        ss.LocalID = CShort(numb)
                    Next

                End If
            Catch ex As Exception


                ' Any exception during detaching or renumbering is reported through the handler;
                ' steps already done stay done.
                Dim hndlr As New UnexpectedExceptionHandler("IMMSSystem")
                hndlr.HandleException(ex, True)
            End Try
        End Function

    End Class

#End Region

#Region "Custom Manual Events"

    ''' <summary>
    ''' One timed slot of a custom manual: it points to a station, an SSG or nothing (a delay),
    ''' carries a runtime, and tracks its own DataStatus for saving.
    ''' </summary>
    Public Class CustomManualEvent
        Implements SharedLib.IDataObject, ICloneable

        Private _CustomManualEventID As Integer
        Private _LocalID As Integer
        Private _custommanualD As CustomManual
        Private _stationdevice As IStationDevice
        ''' <summary>
        ''' New events start as needing insert, so their first WriteToDB adds a row.
        ''' </summary>
        Private dsCustmanualEvent As DataStatus_e = DataStatus_e.dsNeedsInsert
        Private _runtime As Integer

        ''' <summary>
        ''' Shared by every CustomManualEvent; while IsLoading is True the Runtime setter does not
        ''' mark events dirty.
        ''' </summary>
        Private Shared _mainDBStatus As New LoadStatusManager

        Public Shared Property MainDBStatus() As LoadStatusManager
            Get
                Return CustomManualEvent._mainDBStatus
            End Get
            Set(ByVal Value As LoadStatusManager)
                CustomManualEvent._mainDBStatus = Value
            End Set
        End Property

        Public Enum EnumCustomManualEventType
            cmetStation
            cmetSSG
            cmetDelay
        End Enum

        ''' <summary>
        ''' The default type is delay, which matches the StationDevice default of Nothing.
        ''' </summary>
        Private _CustomManualEventType As EnumCustomManualEventType = EnumCustomManualEventType.cmetDelay

        ''' <summary>
        ''' Setting StationDevice to Nothing right after runs its setter, which turns the type back
        ''' to cmetDelay, so the event ends up as a delay with runtime 0. The Runtime assignment can
        ''' also mark the event dirty when not loading.
        ''' </summary>
        Public Sub ResetEventType()
            _CustomManualEventType = EnumCustomManualEventType.cmetStation
            StationDevice = Nothing
            Runtime = Nothing

        End Sub
        Public ReadOnly Property EventType() As EnumCustomManualEventType
            Get
                Return _CustomManualEventType
            End Get
        End Property
        Public Property EventID() As Integer
            Get
                Return _CustomManualEventID
            End Get
            Set(ByVal Value As Integer)
                _CustomManualEventID = Value
            End Set
        End Property

        Public Property LocalID() As Integer
            Get
                Return _LocalID
            End Get
            Set(ByVal Value As Integer)
                _LocalID = Value
            End Set
        End Property
        Public Property CustomManual() As CustomManual
            Get
                Return _custommanualD
            End Get
            Set(ByVal Value As CustomManual)
                _custommanualD = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the ID of the owning manual, so it throws if CustomManual has not been set.
        ''' </summary>
        Public ReadOnly Property CustomManualID() As Integer
            Get
                Return CustomManual.ID
            End Get
        End Property

        ''' <summary>
        ''' The setter derives the event type from the device: Nothing gives delay, an SSG gives
        ''' SSG, a Station gives station. Any other IStationDevice keeps the previous type. Changing
        ''' the device does not mark the event dirty.
        ''' </summary>
        Public Property StationDevice() As IStationDevice
            Get
                Return _stationdevice
            End Get
            Set(ByVal Value As IStationDevice)
                _stationdevice = Value
                Try
                    If Value Is Nothing Then
                        _CustomManualEventType = EnumCustomManualEventType.cmetDelay
                    ElseIf TypeOf Value Is SSG Then
                        _CustomManualEventType = EnumCustomManualEventType.cmetSSG
                    ElseIf TypeOf Value Is Station Then
                        _CustomManualEventType = EnumCustomManualEventType.cmetStation
                    End If
                Catch ex As Exception

                End Try
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing to this Integer stores 0. Outside loading, every assignment marks the
        ''' event dirty, even when the value is unchanged.
        ''' </summary>
        Public Property Runtime() As Integer
            Get
                Return _runtime
            End Get
            Set(ByVal Value As Integer)
                _runtime = Value
                If MainDBStatus.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.dsDirty
                End If
            End Set
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets the status directly, skipping the IsNewstatusValid check and the dirty propagation
        ''' done by the DataStatus setter.
        ''' </summary>
        Public Sub SetDataStatus(ByVal ds As DataStatus_e)
            dsCustmanualEvent = ds
        End Sub

        Public Property DataStatus() As DataStatus_e Implements SharedLib.IDataObject.DataStatus
            Get
                Return dsCustmanualEvent
            End Get
            Set(ByVal Value As DataStatus_e)
                ' Transitions that IsNewstatusValid rejects are ignored without an error, so
                ' callers cannot assume the status changed.
                If IsNewstatusValid(dsCustmanualEvent, Value) = False Then Exit Property 'invalid new status
                dsCustmanualEvent = Value
                ' Becoming dirty also marks the whole system dirty, which needs CustomManual, its
                ' Controller and Site to be set; otherwise this throws a NullReferenceException.
                If dsCustmanualEvent = DataStatus_e.dsDirty Then _
                    Me.CustomManual.Controller.Site.System.DataStatus = DataStatus_e.dsDirty
            End Set
        End Property

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

        End Function

        ''' <summary>
        ''' Chooses the database call from the current status. Insert needs the connection to be a
        ''' SqlConnection; delete and modify take it as IDbConnection. Only the modify branch moves
        ''' the status on, to loaded-from-DB. Other statuses make no call and still return True. An
        ''' exception is swallowed and the function returns False.
        ''' </summary>
        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.WriteToDB
            Try
                Select Case dsCustmanualEvent
                    Case DataStatus_e.dsNeedsInsert
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddCustomManualEvent(CType(Conn, SqlConnection), Me, False)
                    Case DataStatus_e.dsMarkedForDeletion
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteCustomManualEvent(Conn, Me)
                    Case DataStatus_e.dsDirty
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyCustomManualEvent(Conn, Me)
                        ' Set through the property, so IsNewstatusValid decides whether the move
                        ' from dirty to loaded-from-DB is accepted.
                        Me.DataStatus = DataStatus_e.dsLoadedFromDB
                End Select
                Return True
            Catch ex As Exception
            End Try
        End Function

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

        End Function

        ''' <summary>
        ''' Reflection copy: a new instance is made with the parameterless constructor, then fields
        ''' and then properties are copied. Values that implement ICloneable are cloned, and the
        ''' rest are assigned by reference. An exception outside the inner handlers is swallowed and
        ''' Nothing is returned.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Try
                'Returns the cloned object
                Dim obj As Object
                ' Activator.CreateInstance needs a parameterless constructor, which New()
                ' provides.
                obj = System.Activator.CreateInstance(Me.GetType())
                Dim i As Integer = 0
                ' GetFields() without binding flags yields only public fields. The field pass
                ' therefore covers public fields only, and the property pass below copies the
                ' state exposed through properties.
                Dim fis() As System.Reflection.FieldInfo = obj.GetType().GetFields()
                Dim fi As System.Reflection.FieldInfo
                Dim tt As Type
                Dim tt2 As Type
                ' fis and this loop both come from the same runtime type, and i counts along with
                ' the loop, so fis(i) is meant to describe the same field as fi.
                For Each fi In Me.GetType().GetFields()
                    'Is it ICloneable type?
                    tt = fi.FieldType.GetInterface("ICloneable", True)
                    If (Not tt Is Nothing) Then
                        'CLONEABLE OBJECT FIELD DETECTED! As this appears to be
                        'a ICloneable object, clone it rather than just assign it.
                        Dim ic As ICloneable = fi.GetValue(Me)
                        'Clone it and assign it rather than just assign it
                        Try
                            ' A failure on one field is reported and the copy goes on with the
                            ' next field.
                            fis(i).SetValue(obj, ic.Clone())
                        Catch ex As Exception

                            Dim hndlr As New UnexpectedExceptionHandler("IMMSSystem")
                            hndlr.HandleException(ex, True)
                        End Try
                    Else
                        'Is this a regular non-cloneable field? If so, copy it over.
                        Try
                            fis(i).SetValue(obj, fi.GetValue(Me))
                        Catch ex As Exception

                            Dim hndlr As New UnexpectedExceptionHandler("IMMSSystem")
                            hndlr.HandleException(ex, True)
                        End Try
                    End If

                    'Is this an enumerable class? This would be good to know.
                    tt2 = fi.FieldType.GetInterface("IEnumerable", True)

                    ' For list or dictionary fields, each ICloneable element of the source is
                    ' cloned into the list or dictionary that the copy's field now holds. Elements
                    ' that are not cloneable are left as they are.
                    If (Not tt2 Is Nothing) Then
                        Dim cen As Collections.IEnumerable = fi.GetValue(Me)
                        Dim ii As Type = fis(i).FieldType.GetInterface("IList", True)
                        Dim id As Type = fis(i).FieldType.GetInterface("IDictionary", True)
                        Dim j As Integer = 0
                        'Handle ilist objects
                        If Not ii Is Nothing Then
                            Dim cp As Collections.IList = fis(i).GetValue(obj)
                            Dim o As Object
                            For Each o In cen
                                'Get the value of the item in the original collection
                                tt = o.GetType().GetInterface("ICloneable", True)
                                If Not tt Is Nothing Then
                                    'Clone it
                                    Dim oc As ICloneable = o
                                    ' Elements are replaced by position, with j counting along the
                                    ' source enumeration, so the copy's list must already have at
                                    ' least as many items as the source.
                                    cp(j) = oc.Clone()
                                End If
                                j += 1
                            Next
                            'Handle Idictionary objects
                        ElseIf Not id Is Nothing Then
                            ' Dictionary entries are written by key, which replaces an existing
                            ' key or adds a new one.
                            Dim cp As Collections.IDictionary = fis(i).GetValue(obj)
                            j = 0
                            For Each de As Collections.DictionaryEntry In cen
                                'Get the value of the item in the original collection
                                tt = de.Value.GetType().GetInterface("ICloneable", True)
                                If Not tt Is Nothing Then
                                    'Clone it
                                    Dim oc As ICloneable = de.Value
                                    'Add the new item and original key
                                    cp(de.Key) = oc.Clone()
                                End If
                                j += 1
                            Next
                        End If
                    End If
                    i += 1
                Next

                'Do the same thing for properties as well
                Try
                    ' pis and the loop below come from the same type, so pis(i) is taken to match
                    ' pi. GetProperties() also returns public shared properties such as
                    ' MainDBStatus.
                    Dim pis() As System.Reflection.PropertyInfo = obj.GetType().GetProperties()
                    i = 0
                    Dim pi As System.Reflection.PropertyInfo
                    ' The Item property is skipped because an indexer needs arguments, and
                    ' GetValue with Nothing would fail on it.
                    For Each pi In Me.GetType().GetProperties()
                        'Skip the item property as special case
                        If pi.Name <> "Item" Then
                            'Is it ICloneable type?
                            tt = pi.PropertyType.GetInterface("ICloneable", True)
                            If Not tt Is Nothing Then
                                'CLONEABLE OBJECT FIELD DETECTED! As this appears to be
                                'a ICloneable object, clone it rather than just assign it.
                                Dim ic As ICloneable = pi.GetValue(Me, Nothing)
                                'Clone it and assign it rather than just assign it
                                If pi.CanWrite = True Then
                                    Try
                                        pis(i).SetValue(obj, ic.Clone(), Nothing)
                                    Catch ex As Exception

                                        Dim hndlr As New UnexpectedExceptionHandler("IMMSSystem")
                                        hndlr.HandleException(ex, True)
                                    End Try
                                End If
                            Else
                                If pi.CanWrite = True Then
                                    Try
                                        ' Values go through the public setters, so their side
                                        ' effects also happen on the copy: the device sets the
                                        ' event type, Runtime may mark the copy dirty, and
                                        ' DataStatus goes through IsNewstatusValid.
                                        pis(i).SetValue(obj, pi.GetValue(Me, Nothing), Nothing)
                                    Catch ex As Exception

                                        Dim hndlr As New UnexpectedExceptionHandler("IMMSSystem")
                                        hndlr.HandleException(ex, True)
                                    End Try
                                End If
                            End If

                            'Is this an enumerable class? This would be good to know.
                            tt2 = pi.PropertyType.GetInterface("IEnumerable", True)

                            If (Not tt2 Is Nothing) Then
                                Dim cen As Collections.IEnumerable = pi.GetValue(Me, Nothing)
                                Dim ii As Type = pis(i).PropertyType.GetInterface("IList", True)
                                Dim id As Type = pis(i).PropertyType.GetInterface("IDictionary", True)
                                Dim j As Integer = 0
                                'Handle ilist objects
                                If Not ii Is Nothing Then
                                    Dim cp As Collections.IList = pis(i).GetValue(obj, Nothing)
                                    Dim o As Object
                                    For Each o In cen
                                        'Get the value of the item in the original collection
                                        tt = o.GetType().GetInterface("ICloneable", True)
                                        If Not tt Is Nothing Then
                                            'Clone it
                                            Dim oc As ICloneable = o
                                            cp(j) = oc.Clone()
                                        End If
                                        j += 1
                                    Next
                                    'Handle Idictionary objects
                                ElseIf Not id Is Nothing Then
                                    Dim cp As Collections.IDictionary = pis(i).GetValue(obj, Nothing)
                                    j = 0
                                    For Each de As Collections.DictionaryEntry In cen
                                        'Get the value of the item in the original collection
                                        tt = de.Value.GetType().GetInterface("ICloneable", True)
                                        If Not tt Is Nothing Then
                                            'Clone it
                                            Dim oc As ICloneable = de.Value
                                            'Add the new item and original key
                                            cp(de.Key) = oc.Clone()
                                        End If
                                        j += 1
                                    Next
                                End If
                            End If
                        End If

                        ' i moves on for every property, including skipped ones, which keeps it
                        ' aligned with pis.
                        i += 1
                    Next
                Catch ex As Exception


                    ' One handler covers the whole property pass, so an exception outside the
                    ' inner Try blocks stops copying the remaining properties, and the partly
                    ' copied object is still returned.
                    Dim hndlr As New UnexpectedExceptionHandler("IMMSSystem")
                    hndlr.HandleException(ex, True)
                End Try

                'Return the object to the caller
                Return obj
            Catch ex As Exception

            End Try
        End Function

    End Class

    ''' <summary>
    ''' List of one manual's events, limited to 50 entries to match the 50 slots made by
    ''' CreateCMESlots.
    ''' </summary>
    <Serializable()> _
    Public Class CustomManualEvents
        Inherits CollectionBase

        Public Sub New()

        End Sub

        ' make each element of the collection accessible by its index
        Default Public Overloads Property Item(ByVal index As Integer) As CustomManualEvent
            Get
                ' A bad index or failed cast is swallowed, and the getter then returns Nothing.
                Try
                    Return CType(Me.InnerList(index), CustomManualEvent)
                Catch ex As Exception
                End Try

            End Get
            Set(ByVal Value As CustomManualEvent)
                ' Failures such as an out-of-range index are swallowed, so a set that fails leaves
                ' the list unchanged without any error.
                Try
                    Me.InnerList(index) = DirectCast(Value, CustomManualEvent)
                Catch ex As Exception
                End Try
            End Set
        End Property

        Public Overloads Sub Add(ByVal cme As CustomManualEvent)
            ' Adds beyond 50 entries are ignored without any error.
            If InnerList.Count >= 50 Then
                Exit Sub
            End If
            Me.InnerList.Add(cme)

        End Sub

        ''' <summary>
        ''' Renumbers LocalID as 1..n in list order, for example after events were removed from the
        ''' list.
        ''' </summary>
        Public Sub UpdateLocalIDs()
            Dim localidx As Integer
            Dim cme As CustomManualEvent
            For Each cme In Me.InnerList
                localidx += 1
                cme.LocalID = localidx
            Next
        End Sub

        ''' <summary>
        ''' An event that was never saved is dropped from the list at once. A saved event only gets
        ''' marked for deletion, subject to IsNewstatusValid, and stays in the list so a later
        ''' WriteToDB can delete its row.
        ''' </summary>
        Public Overloads Sub Remove(ByVal cme As CustomManualEvent)
            If cme.DataStatus = DataStatus_e.dsNeedsInsert Then
                Me.InnerList.Remove(cme)
            Else
                cme.DataStatus = DataStatus_e.dsMarkedForDeletion
            End If
        End Sub

        ''' <summary>
        ''' Takes the event out of the list regardless of its status, for use once its row is gone.
        ''' Removing an event that is not in the list leaves the list as it is.
        ''' </summary>
        Public Sub ObjectRemoved(ByVal cme As CustomManualEvent)
            Try
                InnerList.Remove(cme)
            Catch ex As Exception

            End Try
        End Sub

    End Class

    ''' <summary>
    ''' A named custom manual of an ACC controller, owning up to 50 events. It saves itself through
    ''' DataStatus and WriteToDB and is exposed to the comm layer as a system device.
    ''' </summary>
    <Serializable()> _
    Public Class CustomManual
        Implements SharedLib.IDataObject, ISystemDevice

        Private _CustomManualD As Integer
        Private _LocalId As Integer
        Private _name As String
        Private _SafeName As String = ""
        Private _Controller As ACCController
        Private _RetrievedCustomManual As AccServerCore.AccCoreFramework.structCustomManual
        Private _UseStationCycleAndSoak As Boolean
        Private _DataStatus As DataStatus_e = DataStatus_e.dsNeedsInsert
        ''' <summary>
        ''' The event list is created with the object, so it is not Nothing unless replaced through
        ''' the setter.
        ''' </summary>
        Private _CustomManualEvents As CustomManualEvents = New CustomManualEvents

        Public Property RetrievedCustomManual() As AccServerCore.AccCoreFramework.structCustomManual
            Get
                Return _RetrievedCustomManual
            End Get
            Set(ByVal Value As AccServerCore.AccCoreFramework.structCustomManual)
                _RetrievedCustomManual = Value
            End Set
        End Property

        ''' <summary>
        ''' A separate shared loader flag from the one in CustomManualEvent; this one controls dirty
        ''' marking in CustomManual's setters.
        ''' </summary>
        Private Shared _mainDBStatus As New LoadStatusManager

        Public Shared Property MainDBStatus() As LoadStatusManager
            Get
                Return CustomManual._mainDBStatus
            End Get
            Set(ByVal Value As LoadStatusManager)
                CustomManual._mainDBStatus = Value
            End Set
        End Property

        ''' <summary>
        ''' Fills the manual with 50 empty slots that have LocalIDs 1 to 50, no device and runtime
        ''' 0. Nothing happens without a Controller, because IDs and dirty propagation go through
        ''' Controller.Site.System. Since Add stops at 50, a manual that already has events only
        ''' gets slots up to 50 in total.
        ''' </summary>
        Public Sub CreateCMESlots(Optional ByVal autoID As Boolean = False)
            Try
                Dim i As Integer
                If Me.Controller Is Nothing Then
                    Exit Sub
                End If

                For i = 0 To 49
                    Dim cme As New CustomManualEvent()
                    ' The owner is set before Runtime, so that if Runtime marks the slot dirty,
                    ' the change can reach Controller.Site.System through CustomManual.
                    cme.CustomManual = Me
                    cme.LocalID = i + 1
                    cme.StationDevice = Nothing
                    cme.Runtime = Nothing
                    If autoID = True Then
                        ' With autoID, each slot takes the system's next ID for the
                        ' custom-manual-events table and increments that counter. A counter at 100
                        ' gives IDs 100 to 149 and leaves 150. Without autoID every slot gets -1.
                        cme.EventID = Controller.Site.System(IMMSEnums.TableType.CustMansEvents_tt_e)
                        Controller.Site.System(IMMSEnums.TableType.CustMansEvents_tt_e) += 1
                    Else
                        cme.EventID = -1
                    End If
                    Me.CustomManualEvents.Add(cme)
                Next
            Catch ex As Exception

                Dim hndlr As New UnexpectedExceptionHandler("IMMSSystem")
                hndlr.HandleException(ex, True)
            End Try
        End Sub


#Region "Properties"
        Public Property ID() As Integer
            Get
                Return _CustomManualD
            End Get
            Set(ByVal Value As Integer)
                _CustomManualD = Value
            End Set
        End Property

        Public Property LocalID() As Integer
            Get
                Return _LocalId
            End Get
            Set(ByVal Value As Integer)
                _LocalId = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                ' Outside loading, renaming marks the manual dirty. SafeName's setter does not.
                _name = Value
                If MainDBStatus.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.dsDirty
                End If
            End Set
        End Property

        Public Property SafeName() As String
            Get
                Return _SafeName
            End Get
            Set(ByVal Value As String)
                _SafeName = Value
            End Set
        End Property

        Public Property Controller() As ACCController
            Get
                Return _Controller
            End Get
            Set(ByVal Value As ACCController)
                _Controller = Value
            End Set
        End Property

        Public Property UseStationCycleAndSoak() As Boolean
            Get
                Return _UseStationCycleAndSoak
            End Get
            Set(ByVal Value As Boolean)
                _UseStationCycleAndSoak = Value
                If MainDBStatus.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.dsDirty
                End If
            End Set
        End Property

        Public Property CustomManualEvents() As CustomManualEvents
            Get
                Return _CustomManualEvents
            End Get
            Set(ByVal Value As CustomManualEvents)
                _CustomManualEvents = Value
            End Set
        End Property

        Public Sub SetDataStatus(ByVal ds As DataStatus_e)
            _DataStatus = ds
        End Sub

        ''' <summary>
        ''' Same rules as the event status: IsNewstatusValid can silently reject a change, and dirty
        ''' is passed to Controller.Site.System, which must exist.
        ''' </summary>
        Public Property DataStatus() As DataStatus_e Implements SharedLib.IDataObject.DataStatus
            Get
                Return _DataStatus
            End Get
            Set(ByVal Value As DataStatus_e)
                If IsNewstatusValid(_DataStatus, Value) = False Then Exit Property 'invalid new status
                _DataStatus = Value
                If _DataStatus = DataStatus_e.dsDirty Then _
                    Me.Controller.Site.System.DataStatus = DataStatus_e.dsDirty
            End Set
        End Property

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

        End Function

        ''' <summary>
        ''' Chooses the database work from the manual's status. Inserting adds only the manual's own
        ''' row; its events are saved separately. Deleting removes each event's row and then the
        ''' manual's row. Modify moves the status to loaded-from-DB. An exception is swallowed and
        ''' returns False.
        ''' </summary>
        Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.WriteToDB
            Try
                Dim intCME As Integer
                Dim CME As CustomManualEvent
                Select Case _DataStatus
                    Case DataStatus_e.dsNeedsInsert
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddCustomManual(CType(Conn, SqlConnection), Me, False)
                    Case DataStatus_e.dsMarkedForDeletion
                        ' Walks the events backwards because Remove can take an event out of the
                        ' list, and going from the end keeps the remaining indexes valid.
                        For intCME = Me.CustomManualEvents.Count - 1 To 0 Step -1
                            CME = CustomManualEvents(intCME)
                            IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteCustomManualEvent(Conn, CME)
                            ' Remove drops events that were never saved. Saved events are only
                            ' marked for deletion and stay in the list.
                            Me.CustomManualEvents.Remove(CME)
                        Next
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteCustomManual(Conn, Me)
                    Case DataStatus_e.dsDirty
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyCustomManual(Conn, Me)
                        ' Goes through the property, so IsNewstatusValid decides whether the
                        ' manual actually leaves the dirty state.
                        Me.DataStatus = DataStatus_e.dsLoadedFromDB
                End Select
                Return True
            Catch ex As Exception
            End Try
        End Function

        Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

        End Function

#End Region

        ''' <summary>
        ''' Returns the system-wide water flow unit. If Controller, Site or System is missing, the
        ''' exception is swallowed and the enum's default value is returned.
        ''' </summary>
        Public Function GetFlowUnits() As FlowUnit_e Implements ISystemDevice.GetFlowUnits
            Try
                Return Me.Controller.Site.System.WaterFlowUnit
            Catch ex As Exception

            End Try

        End Function

#Region "ISystemDevice Implementation"

        ''' <summary>
        ''' The comm layer identifies the manual by its database ID.
        ''' </summary>
        Public ReadOnly Property DeviceID() As Integer Implements GenericCommManager.mdlDeclarations.ISystemDevice.DeviceID
            Get
                Return ID
            End Get
        End Property

        Public ReadOnly Property DeviceType() As GenericCommManager.mdlDeclarations.DeviceType_e Implements GenericCommManager.mdlDeclarations.ISystemDevice.DeviceType
            Get
                Return DeviceType_e.dtCustomManual
            End Get
        End Property

#End Region
    End Class

#End Region


End Namespace
