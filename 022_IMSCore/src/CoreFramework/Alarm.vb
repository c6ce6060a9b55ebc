' Holds one alarm record of a controller: type, date, start time, duration, completion and unread
' flags, plus the AlarmID and LocalID identifiers. Each tracked setter marks the record Modify
' unless the shared LoadStatusManager reports a load in progress, and the DataStatus setter passes
' the change up to the owning system through Controller.Site.System. WriteToDB then turns the
' current status into an add, delete or modify database call. Clone builds a copy of the runtime
' type by reflection, deep-cloning ICloneable members and the elements of list and dictionary
' members. A Controller with a reachable Site.System must be assigned before any tracked value
' changes outside a load, since the DataStatus setter reads that chain without a guard.
Namespace CoreFramework
<Serializable()> _
Public Class Alarm
#Region "implements ISystemDevice"
    Implements GenericCommManager.mdlDeclarations.ISystemDevice
    Implements ControllerEmulation.SharedLib.IDataObject
    Implements ICloneable

    ''' <summary>
    ''' One LoadStatusManager instance shared by every Alarm, not one per record; assigning it
    ''' replaces it for all alarms.
    ''' </summary>
    Public Shared Property MainDBStatus() As ControllerEmulation.SharedLib.LoadStatusManager
        Get
            Return m_MainDBStatus
        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.LoadStatusManager)
            m_MainDBStatus = Value
        End Set
    End Property
#End Region

#Region "variables"
    ''' <summary>
    ''' Created once when the type initialises, so MainDBStatus is never Nothing unless a caller
    ''' assigns Nothing.
    ''' </summary>
    Private Shared m_MainDBStatus As New ControllerEmulation.SharedLib.LoadStatusManager
    Private m_AlarmID As Integer
    Private m_LocalID As Integer
    Private m_AlarmType As Integer
    Private m_AlarmDate As DateTime
    Private m_StartTime As DateTime
    Private m_Duration As Integer
    Private m_Complete As Boolean    ' alarm has been cleared.
    ''' <summary>
    ''' New alarms start unread until NotReadFlag is cleared.
    ''' </summary>
    Private m_NotReadFlag As Boolean = True
    ''' <summary>
    ''' New instances start in Add, so a freshly built alarm passed to WriteToDB is inserted rather
    ''' than updated.
    ''' </summary>
    Private m_DataStatus As ControllerEmulation.SharedLib.DataStatus_e = ControllerEmulation.SharedLib.DataStatus_e.Add
#End Region

#Region "properties"
    ''' <summary>
    ''' Returns -1 both when no Controller is set and when reading Controller.Site throws, so
    ''' callers cannot tell those two cases apart.
    ''' </summary>
    Public ReadOnly Property SiteID() As Integer
        Get
            Try
                If Me.Controller IsNot Nothing Then
                    Return Me.Controller.Site.SiteID
                Else
                    Return -1
                End If
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

    Public Property Controller() As ControllerBase
        Get
            Try
                Return m_Controller
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As ControllerBase)
            m_Controller = Value
        End Set
    End Property
    Private m_Controller As ControllerBase

    ''' <summary>
    ''' Gives -1 when no Controller is assigned.
    ''' </summary>
    Public ReadOnly Property ControllerID() As Integer
        Get
            Try
                If Me.Controller IsNot Nothing Then
                    Return Me.Controller.ControllerID
                Else
                    Return -1
                End If
            Catch ex As Exception
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Setters of this kind mark the record Modify only outside a load, so values filled in while
    ''' loading from the database do not flag the record for writing back.
    ''' </summary>
    Public Property NotReadFlag() As Boolean
        Get
            Return m_NotReadFlag
        End Get
        Set(ByVal Value As Boolean)
            m_NotReadFlag = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modify
            End If
        End Set
    End Property

    Public Property CompleteFlag() As Boolean
        Get
            Return m_Complete
        End Get
        Set(ByVal Value As Boolean)
            m_Complete = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modify
            End If
        End Set
    End Property
    ''' <summary>
    ''' Negative durations are stored as zero; setting -5 leaves Duration at 0, while 0 and positive
    ''' values are kept as given.
    ''' </summary>
    Public Property Duration() As Integer
        Get
            Return m_Duration
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            m_Duration = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modify
            End If
        End Set
    End Property
    Public Property StartTime() As DateTime
        Get
            Return m_StartTime
        End Get
        Set(ByVal Value As DateTime)
            m_StartTime = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modify
            End If
        End Set
    End Property
    Public Property AlarmDate() As DateTime
        Get
            Try
                Return m_AlarmDate
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As DateTime)
            m_AlarmDate = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modify
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored as a plain Integer; the getter casts it back, so any stored number is returned even
    ''' if the enum has no member for it.
    ''' </summary>
    Public Property AlarmType() As IMMSEnums.EnumAlarmType
        Get
            Return CType(m_AlarmType, IMMSEnums.EnumAlarmType)
        End Get
        Set(ByVal Value As IMMSEnums.EnumAlarmType)
            ' A negative value, for example CType(-1, EnumAlarmType), is replaced by eNoAlarm
            ' before storing.
            If CType(Value, Integer) < 0 Then
                Value = IMMSEnums.EnumAlarmType.eNoAlarm
            End If
            m_AlarmType = CType(Value, Integer)
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modify
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other setters, LocalID and AlarmID do not touch DataStatus, so reassigning an
    ''' identifier does not mark the record for writing.
    ''' </summary>
    Public Property LocalID() As Integer
        Get
            Return m_LocalID
        End Get
        Set(ByVal Value As Integer)
            m_LocalID = Value
        End Set
    End Property
    Public Property AlarmID() As Integer
        Get
            Return m_AlarmID
        End Get
        Set(ByVal Value As Integer)
            m_AlarmID = Value
        End Set
    End Property

#End Region

#Region "methods"

    Public Sub New()
    End Sub

#Region "implements ISystemDevice"
    ''' <summary>
    ''' The interface's device identity is the AlarmID, so two alarms with the same AlarmID report
    ''' the same DeviceID.
    ''' </summary>
    Public ReadOnly Property DeviceID() As Integer Implements GenericCommManager.mdlDeclarations.ISystemDevice.DeviceID
        Get
            Return Me.AlarmID
        End Get
    End Property
    ''' <summary>
    ''' Reports acc_StationLog when the owning controller is an ACCController and StationLog
    ''' otherwise, including when Controller is Nothing; subclasses may override it.
    ''' </summary>
    Public Overridable ReadOnly Property DeviceType() As GenericCommManager.mdlDeclarations.DeviceType_e Implements GenericCommManager.mdlDeclarations.ISystemDevice.DeviceType
        Get
            Try
                If TypeOf Me.Controller Is ACCController Then
                    Return GenericCommManager.mdlDeclarations.DeviceType_e.acc_StationLog
                End If
                Return GenericCommManager.mdlDeclarations.DeviceType_e.StationLog
            Catch ex As Exception
            End Try
        End Get
    End Property
#End Region

    'change my status
    Public Sub SetDataStatus(ByVal ds As ControllerEmulation.SharedLib.DataStatus_e)
        ' Assigns the status directly, without the IsNewstatusValid check the DataStatus setter
        ' applies, then marks the system Modify; a missing Controller, Site or System is silently
        ' ignored here.
        m_DataStatus = ds
        Try
            Me.Controller.Site.System.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modify
        Catch ex As Exception
        End Try
    End Sub
    Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get
            Return m_DataStatus
        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)
            ' A new status is taken only when IMMSTools.IsNewstatusValid accepts the move from the
            ' current status; a rejected value leaves both this record and the system unchanged.
            If IMMSTools.IsNewstatusValid(m_DataStatus, Value) Then
                m_DataStatus = Value
                ' Only Add, Modify and Delete mark the owning system as Modify; any other accepted
                ' status changes just this record.
                Select Case m_DataStatus
                    Case ControllerEmulation.SharedLib.DataStatus_e.Add, ControllerEmulation.SharedLib.DataStatus_e.Modify, ControllerEmulation.SharedLib.DataStatus_e.Delete
                        Me.Controller.Site.System.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modify
                End Select
            End If
        End Set
    End Property
    ''' <summary>
    ''' With no Controller, Return Nothing yields the enum's default value of zero, not a null.
    ''' </summary>
    Public Function GetFlowUnits() As ControllerEmulation.FlowUnit_e Implements GenericCommManager.mdlDeclarations.ISystemDevice.GetFlowUnits
        If Me.Controller IsNot Nothing Then
            Return Me.Controller.Site.System.WaterFlowUnit
        Else
            Return Nothing
        End If
    End Function

#Region "methods implemented to IDataObject"
    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function
    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function
    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Try
            ' For an ACCStationLogItem instance only the Add status produces a write; Modify and
            ' Delete statuses are not written for that type.
            If TypeOf Me Is ACCStationLogItem Then
                If m_DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Add Then
                    ' The connection is cast to SqlConnection; any other IDbConnection raises
                    ' InvalidCastException, which the Catch below turns into a False result.
                    IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddStationLogItem(CType(Conn, SqlClient.SqlConnection), CType(Me, ACCStationLogItem))
                End If
            Else
                ' Each status maps to one database call; a status other than Add, Delete or Modify
                ' writes nothing.
                Select Case m_DataStatus
                    Case ControllerEmulation.SharedLib.DataStatus_e.Add
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddAlarm(CType(Conn, SqlClient.SqlConnection), Me, False)
                    Case ControllerEmulation.SharedLib.DataStatus_e.Delete
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteAlarm(Conn, Me)
                    Case ControllerEmulation.SharedLib.DataStatus_e.Modify
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyAlarm(Conn, Me)
                End Select
            End If
            ' True means no exception was raised, including when nothing was written; m_DataStatus
            ' is left unchanged after a write, so the caller decides when to reset it.
            Return True
        Catch ex As Exception
            ' Failures go to the shared unexpected-exception handler under the "IMMSSystem" name,
            ' and the method reports False.
            Dim handle As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
            handle.HandleException(ex, True)
            Return False
        End Try

    End Function
#End Region
    Public Function Clone() As Object Implements ICloneable.Clone
        Try
            ' Creates the copy from the runtime type, so a subclass clones as that subclass; the
            ' type needs a public parameterless constructor.
            Dim NewS As Object = Activator.CreateInstance(Me.GetType)
            Dim i As Integer = 0
            ' GetFields with no binding flags returns only public fields; every field declared in
            ' Alarm is private, so for Alarm itself this loop finds nothing and its state is
            ' copied through the properties below.
            Dim ntFields As System.Reflection.FieldInfo() = NewS.GetType.GetFields
            'clone fields
            Dim tmpFields() As Reflection.FieldInfo = Me.GetType.GetFields()
            ' Source and target fields are paired by position through i, which works because both
            ' arrays come from the same runtime type.
            For Each nField As Reflection.FieldInfo In tmpFields
                Dim icloneField As Type = nField.FieldType.GetInterface("ICloneable", True)

                ' Values whose field type implements ICloneable get their own clone; all other
                ' values are copied as is, meaning value types are copied and reference types are
                ' shared.
                If (Not icloneField Is Nothing) Then
                    Dim IClone As ICloneable = CType(nField.GetValue(Me), ICloneable)
                    Try
                        ntFields(i).SetValue(NewS, IClone.Clone())
                    Catch ex As Exception
                        Dim handle As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        handle.HandleException(ex, True)
                    End Try
                Else
                    Try
                        ntFields(i).SetValue(NewS, nField.GetValue(Me))
                    Catch ex As Exception
                        Dim handle As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        handle.HandleException(ex, True)
                    End Try
                End If
                'check for iEnumerable
                Dim ienumerableField As Type = nField.FieldType.GetInterface("IEnumerable", True)
                ' For enumerable fields the target's collection is then walked alongside the
                ' source, putting clones of ICloneable elements in the same list index or under
                ' the same dictionary key; with three cloneable list items, slots 0, 1 and 2 are
                ' overwritten.
                If (Not ienumerableField Is Nothing) Then
                    Dim Ie As IEnumerable = CType(nField.GetValue(Me), IEnumerable)
                    'Determine if it's an IList or IDictionary
                    Dim NtIList As Type = ntFields(i).FieldType.GetInterface("IList", True)
                    Dim NtIDictionary As Type = ntFields(i).FieldType.GetInterface("IDictionary", True)
                    Dim j As Integer = 0
                    'handle ilist
                    If (Not NtIList Is Nothing) Then
                        Dim thisIList As IList = CType(ntFields(i).GetValue(NewS), IList)
                        For Each de2 As Object In Ie
                            Dim icloneAccount2 As Type = de2.GetType.GetInterface("ICloneable", True)
                            If (Not icloneAccount2 Is Nothing) Then
                                Dim iClone As ICloneable = CType(de2, ICloneable)
                                thisIList(j) = iClone.Clone
                            End If
                            j += 1
                        Next
                        'handle idictionary
                    ElseIf (Not NtIDictionary Is Nothing) Then
                        Dim thisIDictionary As IDictionary = CType(ntFields(i).GetValue(NewS), IDictionary)
                        j = 0
                        For Each de As DictionaryEntry In Ie
                            Dim icloneField2 As Type = de.Value.GetType.GetInterface("ICloneable", True)
                            If (Not icloneField2 Is Nothing) Then
                                Dim IClone As ICloneable = CType(de.Value, ICloneable)
                                thisIDictionary(de.Key) = IClone.Clone()
                            End If
                            j += 1
                        Next
                    End If
                End If
                i += 1 'increment through fields
            Next
            'clone properties
            Try
                ' Properties are paired by position in the same way, and each value is written
                ' through its setter, so setter rules such as Duration clamping, eNoAlarm
                ' substitution and DataStatus marking apply to the copy.
                Dim ntProps() As Reflection.PropertyInfo = NewS.GetType.GetProperties
                i = 0
                Dim tmpProps() As System.Reflection.PropertyInfo = Me.GetType.GetProperties
                For Each nProp As Reflection.PropertyInfo In tmpProps
                    ' Indexers named Item are skipped because GetValue is called with no index
                    ' arguments.
                    If Not nProp.Name = "Item" Then
                        Dim icloneProp As Type = nProp.PropertyType.GetInterface("ICloneable", True)
                        If (Not icloneProp Is Nothing) Then
                            Dim IClone As ICloneable = CType(nProp.GetValue(Me, Nothing), ICloneable)
                            ' Read-only properties such as SiteID, ControllerID, DeviceID and
                            ' DeviceType are not set on the copy, since they are derived from
                            ' other values.
                            If nProp.CanWrite Then
                                Try
                                    ntProps(i).SetValue(NewS, IClone.Clone(), Nothing)
                                Catch ex As Exception
                                    Dim handle As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    handle.HandleException(ex, True)
                                End Try
                            End If
                        Else
                            If nProp.CanWrite Then
                                Try
                                    ntProps(i).SetValue(NewS, nProp.GetValue(Me, Nothing), Nothing)
                                Catch ex As Exception
                                    Dim handle As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    handle.HandleException(ex, True)
                                End Try
                            End If
                        End If
                        'check for iEnumerable
                        Dim ienumerableProp As Type = nProp.PropertyType.GetInterface("IEnumerable", True)
                        If (Not ienumerableProp Is Nothing) Then
                            Dim Ie As IEnumerable = CType(nProp.GetValue(Me, Nothing), IEnumerable)
                            'Determine if it's an IList or IDictionary
                            Dim NtIList As Type = ntProps(i).PropertyType.GetInterface("IList", True)
                            Dim NtIDictionary As Type = ntProps(i).PropertyType.GetInterface("IDictionary", True)
                            Dim j As Integer = 0
                            'handle ilist
                            If (Not NtIList Is Nothing) Then
                                Dim thisIList As IList = CType(ntProps(i).GetValue(NewS, Nothing), IList)
                                For Each de2 As Object In Ie
                                    Dim icloneAccount2 As Type = de2.GetType.GetInterface("ICloneable", True)
                                    If (Not icloneAccount2 Is Nothing) Then
                                        Dim iClone As ICloneable = CType(de2, ICloneable)
                                        thisIList(j) = iClone.Clone
                                    End If
                                    j += 1
                                Next
                            ElseIf (Not NtIDictionary Is Nothing) Then
                                Dim thisIDictionary As IDictionary = CType(ntProps(i).GetValue(NewS, Nothing), IDictionary)
                                j = 0
                                For Each de As DictionaryEntry In Ie
                                    Dim icloneField2 As Type = de.Value.GetType.GetInterface("ICloneable", True)
                                    If (Not icloneField2 Is Nothing) Then
                                        Dim IClone As ICloneable = CType(de.Value, ICloneable)
                                        thisIDictionary(de.Key) = IClone.Clone()
                                    End If
                                    j += 1
                                Next
                            End If
                        End If
                    End If
                    i += 1
                Next
            Catch ex As Exception
                ' An exception outside the per-property handlers stops the property pass, is sent
                ' to the handler, and the partly filled copy is still returned.
                Dim handle As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                handle.HandleException(ex, True)
            End Try
            ' Returns the new object; an exception escaping to the outer Catch makes the function
            ' return Nothing.
            Return NewS
        Catch ex As Exception
        End Try
    End Function
#End Region
End Class
End Namespace
