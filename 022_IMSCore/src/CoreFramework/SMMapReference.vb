' Describes one Surveyor map file linked to the system: its ID, file path, map type, designation
' and navigation parameters, plus a data status used for saving. Every property setter except
' MapID requests Modified_e when no load is in progress. The DataStatus setter accepts only the
' transitions allowed by IsChangeValid and then marks ParentSystem as modified, while
' SetDataStatus bypasses both steps. ToString and MapName derive a display name from the file
' path, and UpdateURIFromMapName rebuilds that path from a bare name.
Imports System.Data
Imports System.Data.SqlClient
Imports Fenlazo.Surveyor
Imports Fenlazo.Surveyor.SurveyorGraphics.Database
Imports System.IO
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures

Namespace CoreFramework
<Serializable()> _
Public Class SMMapReference
    Implements SharedLib.IDataObject
    ''' <summary>
    ''' Starts at -1 until MapID is set; changing MapID never touches DataStatus.
    ''' </summary>
    Private m_mapID As Int32 = -1
    Private m_mapURI As String = ""
    ''' <summary>
    ''' Assigning Nothing to these enum fields gives each enum its zero value.
    ''' </summary>
    Private m_mapItemType As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapType = Nothing
    Private m_mapItemSource As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapServerSource = Nothing
    Private m_mapItemLifeType As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapDesignation = Nothing
    Private m_smnavparams As String = ""
    Private m_isRootMap As Boolean
    ''' <summary>
    ''' Every new instance starts as Original; IsChangeValid decides which statuses may follow.
    ''' </summary>
    Private m_datastatus As SharedLib.DataStatus_e = SharedLib.DataStatus_e.Original
    ''' <summary>
    ''' When this field is set, each accepted DataStatus change also marks that system Modified_e.
    ''' </summary>
    Public ParentSystem As IMMSSystem

    ''' <summary>
    ''' Excluded from serialization, so a deserialized copy has Nothing here.
    ''' </summary>
    <NonSerialized()> _
    Public MapDBRef As Fenlazo.Surveyor.SurveyorGraphics.Database.SMSite

#Region " Constructors "

    ''' <summary>
    ''' Provides the ability to show the name of the map along with the URI (Path + filename) on the various property grids this
    ''' object is shown on.
    ''' </summary>
    ''' <remarks>This is calculated and not a persisted property.</remarks>
    Public ReadOnly Property MapName() As String
        Get
            ' Derived from MapURI on every read, so it changes as soon as the path changes.
            Return Me.ToString
        End Get
    End Property


    Public Overrides Function ToString() As String
        Try

            ' A path ending in \Maps\North.smp gives "North", and an empty path gives NOT_SET. A
            ' path the Path class rejects lands in the catch, which returns Nothing.
            If (Len(MapURI) > 0) Then
                Return IO.Path.GetFileNameWithoutExtension(MapURI)

            Else
                Return NOT_SET
            End If
        Catch ex As Exception

        End Try

    End Function

    Public Shared Sub UpdateURIFromMapName(ByVal nameIn As String, ByVal mtype As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapType, ByRef mrToUpdate As SMMapReference)
        Try

            ' Removes ".smp" in any letter case wherever it appears, so "North.SMP" becomes
            ' "North". A name that is only the extension becomes empty, and nothing is updated.
            nameIn = Replace(nameIn, ".smp", "", , , CompareMethod.Text)
            If (Len(nameIn) = 0) Then Exit Sub

            ' Only MySurveyor_e maps get a new path: the common application data folder, then
            ' Data\Maps, the active database name, and the name plus .smp. Other map types leave
            ' MapURI unchanged.
            Select Case mtype
                Case SurveyorGraphics.Tools.MapType.MySurveyor_e
                    Dim path As String = ApplicationFeaturesManager.CommonApplicationDataFolderPath & "\Data\Maps\" _
                                     & ApplicationFeaturesManager.ActiveDatabase _
                                     & "\" & nameIn & ".smp"
                    ' Goes through the MapURI setter, so outside loading this also requests
                    ' Modified_e.
                    mrToUpdate.MapURI = path
            End Select

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " properites "

    Public Property DataStatus() As SharedLib.DataStatus_e Implements SharedLib.IDataObject.DataStatus
        Get
            Return m_datastatus
        End Get
        Set(ByVal Value As SharedLib.DataStatus_e)
            ' A rejected transition is dropped silently: the status stays as it was and
            ' ParentSystem is not touched.
            If (IsChangeValid(m_datastatus, Value)) Then
                m_datastatus = Value
                Select Case m_datastatus
                    Case SharedLib.DataStatus_e.New_e
                    Case SharedLib.DataStatus_e.Modified_e
                    Case SharedLib.DataStatus_e.Deleted
                    Case Else
                        Exit Select
                End Select
                ' Reached only after an accepted change, so rejected requests never mark the
                ' parent.
                If (Not ParentSystem Is Nothing) Then ParentSystem.DataStatus = SharedLib.DataStatus_e.Modified_e
            End If

        End Set
    End Property

    ''' <summary>
    ''' Forces any status, skipping IsChangeValid and leaving ParentSystem alone; assigning the
    ''' current value again does nothing.
    ''' </summary>
    Public Sub SetDataStatus(ByVal ds As DataStatus_e)
        Try
            'set status to new but
            'don't go through normal change procedure
            If (Not Me.m_datastatus = ds) Then
                Me.m_datastatus = ds
        End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' From New_e or Modified_e, any target except Original is allowed; from Original, only New_e
    ''' or Deleted is allowed. So an Original map stays Original when a setter requests Modified_e.
    ''' A current value of 0 that no earlier case matches allows any change. Any other current
    ''' status, and any exception, returns False.
    ''' </summary>
    Private Function IsChangeValid(ByVal cur As SharedLib.DataStatus_e, ByVal tovalue As SharedLib.DataStatus_e) As Boolean
        Try
            Select Case cur
                Case SharedLib.DataStatus_e.New_e
                    If (tovalue <> SharedLib.DataStatus_e.Original) Then
                        Return True
                    Else
                        Return False
                    End If
                Case SharedLib.DataStatus_e.Modified_e
                    If (tovalue <> SharedLib.DataStatus_e.Original) Then
                        Return True
                    Else
                        Return False
                    End If
                Case SharedLib.DataStatus_e.Original
                    If (tovalue = SharedLib.DataStatus_e.New_e Or tovalue = SharedLib.DataStatus_e.Deleted) Then
                        Return True
                    Else
                        Return False
                    End If
                Case 0
                    Return True
            End Select
        Catch ex As Exception

        End Try
    End Function

    Public Property MapID() As Int32
        Get
            Return m_mapID
        End Get
        Set(ByVal Value As Int32)
            m_mapID = Value

        End Set
    End Property
    ''' <summary>
    ''' True only for designation None or Global. SMMapReferences counts candidates only when items
    ''' are added or removed, so changing MapDesignation on a listed map does not update that count.
    ''' </summary>
    Public Function IsRootMapCandidate() As Boolean
        If Me.MapDesignation = SurveyorGraphics.Tools.MapDesignation.None _
        Or Me.MapDesignation = SurveyorGraphics.Tools.MapDesignation.[Global] Then
            Return True
        Else
            Return False
        End If
    End Function

 
    ''' <summary>
    ''' As in the other tracked setters, the value is stored first and Modified_e is requested only
    ''' when LoadStatusManager is not loading, so values read from storage do not mark the map as
    ''' changed.
    ''' </summary>
    Public Property IsRootMap() As Boolean
        Get
            Return m_isRootMap
        End Get
        Set(ByVal Value As Boolean)
            m_isRootMap = Value
            If Not SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = SharedLib.DataStatus_e.Modified_e
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contains the UNC path and filename of the .SMP
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MapURI() As String
        Get
            Return m_mapURI
        End Get
        Set(ByVal Value As String)
            m_mapURI = Value
            If Not SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = SharedLib.DataStatus_e.Modified_e
            End If
        End Set
    End Property
    ''' <summary>
    ''' Type of Surveyor map, used when calling the "Newmap" API
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Global, Overview, MySurveyor</remarks>
    Public Property MapType() As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapType
        Get
            Return m_mapItemType
        End Get
        Set(ByVal Value As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapType)
            m_mapItemType = Value
            If Not SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = SharedLib.DataStatus_e.Modified_e
            End If
        End Set
    End Property

    ''' <summary>
    ''' [deprecated] which surveyor server provided this map, (if any)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MapServerSource() As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapServerSource
        Get
            Return m_mapItemSource
        End Get
        Set(ByVal Value As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapServerSource)
            m_mapItemSource = Value
            If Not SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = SharedLib.DataStatus_e.Modified_e
            End If
        End Set
    End Property

    ''' <summary>
    ''' [deprecated] whether or not this map is of managed-type for maintenance on server.
    ''' </summary>
    ''' <value></value>
    ''' <remarks>
    ''' 
    ''' </remarks>
    Public Property MapDesignation() As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapDesignation
        Get
            Return m_mapItemLifeType
        End Get
        Set(ByVal Value As Fenlazo.Surveyor.SurveyorGraphics.Tools.MapDesignation)
            m_mapItemLifeType = Value
            If Not SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = SharedLib.DataStatus_e.Modified_e
            End If
        End Set
    End Property

    Public Property NavParams() As String
        Get
            Return m_smnavparams
        End Get
        Set(ByVal Value As String)
            m_smnavparams = Value
            If Not SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = SharedLib.DataStatus_e.Modified_e
            End If
        End Set
    End Property


#End Region

#Region " Methods "
    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements SharedLib.IDataObject.WriteToDB

    End Function
#End Region

End Class
End Namespace
