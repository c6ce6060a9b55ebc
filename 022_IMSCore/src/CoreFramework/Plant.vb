Option Strict On
Option Explicit On 
Imports ControllerEmulation.SharedLib

Imports IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess

Imports IMSCore.IMMSSQLDBAccess
Imports System.Data
Imports System.Data.SqlClient

Namespace CoreFramework
''' <summary>
''' Class representing an IMMS plant to be assigned to a Site.
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class Plant
    Implements IDataObject

    <NonSerialized()> Private m_errorHandler As New L337Toolkit.UnexpectedExceptionHandler("Plant")

#Region "Member Variables"

    Private m_PlantID As Integer
    Private m_PlantType As ETCalc.ETCalc.ePlantType = ETCalc.ETCalc.ePlantType.GRASS
    Private m_Variety As ETCalc.ETCalc.eVariety = ETCalc.ETCalc.eVariety.GRASS_BERMUDA
    Private m_Name As String = ""
    ''' <summary>
    ''' Defaults are a Kc of 0.7 and a root depth of 0.6 ft.
    ''' </summary>
    Private m_Custom_Kc As Double = 0.7
    Private m_RootZoneDepthInFeet As Double = 0.6
    ''' <summary>
    ''' Set only by the root-depth setters. It stays 0 until one of them runs.
    ''' </summary>
    Private m_RootZoneDepthInMeters As Double
    Private m_InUse As Boolean = False
    ''' <summary>
    ''' A new plant starts as NewData, so its first WriteToDB inserts it.
    ''' </summary>
    Private m_DataStatus As DataStatus_e = DataStatus_e.NewData
    Private m_parentSystem As IMSCore.CoreFramework.IMMSSystem
    ''' <summary>
    ''' While this is True, the name, type, variety, Kc and root-depth setters store values without
    ''' marking the plant as modified.
    ''' </summary>
    Private m_IsNewPlant As Boolean = False
    Private m_IsFullET As Boolean

#End Region

    ''' <summary>
    ''' Event used to notify other objects when this object's data has changed.
    ''' </summary>
    ''' <param name="sender">An object representing this object.</param>
    ''' <remarks></remarks>
    Public Event DataChanged(ByVal sender As Object)


    ''' <summary>
    ''' Will return true if this plants kc = a corresponding WUCOLS kc value.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    ReadOnly Property KcMacthesWucols() As Boolean
        Get
            ' Compares the custom Kc with the ETCalc Kc for the same type and variety, within
            ' 0.001. For example, 0.7 and 0.7005 match.
            Dim diff As Double
            Dim et As New ETCalc.ETCalc
            et.PlantType = m_PlantType
            et.Variety = m_Variety

            diff = Math.Abs(et.Kc - m_Custom_Kc)

            If diff <= 0.001 Then
                Return True
            Else
                Return False
            End If
        End Get

    End Property

    ''' <summary>
    ''' Will return true if this plants root depth = a corresponding WUCOLS root depth value.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    ReadOnly Property RootDepthMatchesWucols() As Boolean
        Get
            Dim diff As Double
            Dim et As New ETCalc.ETCalc
            et.PlantType = m_PlantType
            et.Variety = m_Variety

            ' The comparison is made in feet, the unit ETCalc is compared against here.
            diff = Math.Abs(et.RootZoneDepth - m_RootZoneDepthInFeet)

            If diff <= 0.001 Then
                Return True
            Else
                Return False
            End If
        End Get

    End Property

    ''' <summary>
    ''' Will return true if both the root depth and kc match wucols.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    ReadOnly Property MatchesWucols() As Boolean
        Get
            Dim diff As Double
            Dim diff2 As Double
            Dim et As New ETCalc.ETCalc
            et.PlantType = m_PlantType
            et.Variety = m_Variety

            ' Both the root depth and the Kc must be within 0.001 of the ETCalc values.
            diff2 = Math.Abs(et.RootZoneDepth - m_RootZoneDepthInFeet)
            diff = Math.Abs(et.Kc - m_Custom_Kc)

            If diff2 <= 0.001 AndAlso diff <= 0.001 Then
                Return True
            Else
                Return False
            End If

        End Get

    End Property

    ''' <summary>
    ''' The new isnewplant property allows the ipm builder to tell if a user is setting a plant's
    ''' values for the first time.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property IsNewPlant() As Boolean
        Get
            Return m_IsNewPlant
        End Get
        Set(ByVal Value As Boolean)
            m_IsNewPlant = Value
        End Set
    End Property

    Property SystemObj() As IMSCore.CoreFramework.IMMSSystem
        Get
            Return m_parentSystem
        End Get
        Set(ByVal Value As IMSCore.CoreFramework.IMMSSystem)
            m_parentSystem = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns whether or not this plant is currently being used by any sites.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property IsInUse() As Boolean
        Get
            Return m_InUse
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike the other setters, this one marks the plant as modified even when IsNewPlant
            ' is True. Only loading suppresses it.
            m_InUse = Value

            If (LoadStatusManager.IsLoading = False) Then
                Me.DataStatus = DataStatus_e.Modified

            End If
        End Set
    End Property

    ''' <summary>
    ''' Determines if this plant should be used to calulate full ET on a controller (and be sent down to the controller).
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property IsFullET() As Boolean
        Get
            Return m_IsFullET
        End Get
        Set(ByVal Value As Boolean)
            ' Changing this does not mark the plant as modified.
            m_IsFullET = Value
        End Set
    End Property


#Region "Properties"

    ''' <summary>
    ''' Gets the unique plant ID.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property PlantID() As Integer
        Get
            Return m_PlantID
        End Get
        Set(ByVal Value As Integer)
            m_PlantID = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the plant's name
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value

            If m_IsNewPlant = True Then Exit Property

            If LoadStatusManager.IsLoading = False Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the plant Type (tree, grass, flower, etc.);
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property Type() As ETCalc.ETCalc.ePlantType
        Get
            Return m_PlantType
        End Get
        Set(ByVal Value As ETCalc.ETCalc.ePlantType)
            m_PlantType = Value

            If m_IsNewPlant = True Then Exit Property

            If LoadStatusManager.IsLoading = False Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the plant variety.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property Variety() As ETCalc.ETCalc.eVariety
        Get
            Return m_Variety
        End Get
        Set(ByVal Value As ETCalc.ETCalc.eVariety)
            m_Variety = Value

            If m_IsNewPlant = True Then Exit Property

            If LoadStatusManager.IsLoading = False Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the plant's custom Kc (percentage of evapotranspiration).  Kc
    ''' gets set according to the user's preference--not necessarily what is defined in WUCOLS.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property CustomKc() As Double
        Get
            Return m_Custom_Kc
        End Get
        Set(ByVal Value As Double)
            m_Custom_Kc = Value
            If m_IsNewPlant = True Then Exit Property

            If LoadStatusManager.IsLoading = False Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the root depth in feet.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property RootDepth() As Double
        Get
            Return m_RootZoneDepthInFeet
        End Get
        Set(ByVal Value As Double)
            m_RootZoneDepthInFeet = Value
            ' For example, 2 ft becomes 0.6096 m.
            m_RootZoneDepthInMeters = Value * 0.3048

            If m_IsNewPlant = True Then Exit Property

            If LoadStatusManager.IsLoading = False Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the root depth in inches.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property RootDepthInches() As Double
        Get
            Dim d As Double
            ' For example, 0.6 ft is 7.2 in.
            d = m_RootZoneDepthInFeet * 12
            Return d
        End Get
        Set(ByVal Value As Double)
            ' For example, 18 in becomes 1.5 ft, which is 0.4572 m.
            m_RootZoneDepthInFeet = Value / 12
            m_RootZoneDepthInMeters = m_RootZoneDepthInFeet * 0.3048

            If m_IsNewPlant = True Then Exit Property

            If LoadStatusManager.IsLoading = False Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the root depth in meters.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property RootDepthMeters() As Double
        Get
            Return m_RootZoneDepthInMeters
        End Get
        Set(ByVal Value As Double)
            m_RootZoneDepthInMeters = Value
            ' The two factors are not exact inverses. 1 ft converted to meters and back gives
            ' about 0.999997 ft.
            m_RootZoneDepthInFeet = Value * 3.28083

            If m_IsNewPlant = True Then Exit Property

            If LoadStatusManager.IsLoading = False Then
                Me.DataStatus = DataStatus_e.Modified
            End If
        End Set
    End Property

#End Region 'Properties

#Region "IDataObject Interface"

    ''' <summary>
    ''' Returns the status of the plant.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get
            Return m_DataStatus
        End Get
        Set(ByVal value As ControllerEmulation.SharedLib.DataStatus_e)
            ' IsNewstatusValid decides whether the transition is accepted. A rejected value leaves
            ' the status unchanged, but the code below still runs.
            If IsNewstatusValid(m_DataStatus, value) Then
                m_DataStatus = value
            End If

            ' DeletePending, Modified and NewData all mark the parent system as Modified.
            ' SystemObj must be set before the status is assigned, or a NullReferenceException is
            ' thrown.
            Select Case m_DataStatus

                Case Is = DataStatus_e.DeletePending
                    m_parentSystem.DataStatus = DataStatus_e.Modified
                Case Is = DataStatus_e.Modified
                    m_parentSystem.DataStatus = DataStatus_e.Modified
                Case Is = DataStatus_e.NewData
                    m_parentSystem.DataStatus = DataStatus_e.Modified
            End Select

            ' Listeners are not notified of status changes made during a load.
            If LoadStatusManager.IsLoading = False Then
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Try
            ' NewData inserts, DeletePending deletes and Modified updates. Any other status writes
            ' nothing. The status is not changed here.
            Select Case m_DataStatus
                Case DataStatus_e.NewData
                    ' CType throws InvalidCastException if Conn is not a SqlConnection.
                    Call IMMSSQL2005DBAccess.AddPlant(CType(Conn, SqlConnection), Me)
                Case DataStatus_e.DeletePending
                    Call IMMSSQL2005DBAccess.DeletePlant(Conn, Me)

                Case DataStatus_e.Modified
                    Call IMMSSQL2005DBAccess.ModifyPlant(CType(Conn, SqlConnection), Me)
                Case Else


            End Select
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region 'IDataObject Interface

End Class
End Namespace
