' Holds one ET detail reading for a controller, with its date, hour marker, ET, solar,
' temperature, humidity, rain and wind values, and saves it through the IDataObject contract. Its
' status starts as NewData, and WriteToDB inserts the point only while it is still in that status.
' The two refresh methods have empty bodies and return False.
Option Strict On
Option Explicit On 
Imports ControllerEmulation.SharedLib
Namespace CoreFramework
<Serializable()> Public Class ETDetailDataPoint
    Implements ControllerEmulation.SharedLib.IDataObject

#Region " Data Structures "

    Private m_ID As Integer

    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property

    Private m_DateMarker As DateTime

    Public Property DateMarker() As DateTime
        Get
            Return m_DateMarker
        End Get
        Set(ByVal Value As DateTime)
            m_DateMarker = Value
        End Set
    End Property

    Private m_HourMarker As Integer

    Public Property HourMarker() As Integer
        Get
            Return m_HourMarker
        End Get
        Set(ByVal Value As Integer)
            m_HourMarker = Value
        End Set
    End Property

    Private m_ET As Double

    Public Property ET() As Double
        Get
            Return m_ET
        End Get
        Set(ByVal Value As Double)
            m_ET = Value
        End Set
    End Property

    Private m_Solar As Double

    Public Property Solar() As Double
        Get
            Return m_Solar
        End Get
        Set(ByVal Value As Double)
            m_Solar = Value
        End Set
    End Property

    Private m_Temp As Double

    Public Property Temp() As Double
        Get
            Return m_Temp
        End Get
        Set(ByVal Value As Double)
            m_Temp = Value
        End Set
    End Property


    Private m_Humidity As Double

    Public Property Humidity() As Double
        Get
            Return m_Humidity
        End Get
        Set(ByVal Value As Double)
            m_Humidity = Value
        End Set
    End Property


    Private m_Rain As Double

    Public Property Rain() As Double
        Get
            Return m_Rain
        End Get
        Set(ByVal Value As Double)
            m_Rain = Value
        End Set
    End Property


    Private m_Wind As Double

    Public Property Wind() As Double
        Get
            Return m_Wind
        End Get
        Set(ByVal Value As Double)
            m_Wind = Value
        End Set
    End Property


    ''' <summary>
    ''' Points at the controller this reading belongs to. The class is Serializable and this field
    ''' is not marked NonSerialized, so serializing a point also serializes the controller it refers
    ''' to.
    ''' </summary>
    Private m_Controller As ControllerBase

    Public Property Controller() As ControllerBase
        Get
            Return m_Controller
        End Get
        Set(ByVal Value As ControllerBase)
            m_Controller = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as NewData, so a newly built point is inserted the first time WriteToDB is called.
    ''' WriteToDB does not change this value after inserting, so the caller has to set DataStatus if
    ''' it wants to record the save.
    ''' </summary>
    Private m_DataStatus As DataStatus_e = DataStatus_e.NewData

#End Region

#Region "IDataObject Interface"

    Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get
            Return m_DataStatus
        End Get
        Set(ByVal value As ControllerEmulation.SharedLib.DataStatus_e)
            m_DataStatus = value
        End Set
    End Property

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    ''' <summary>
    ''' Only NewData leads to a write. For Modified, DeletePending or any other status, no Case
    ''' matches and the function returns False, the default Boolean value.
    ''' </summary>
    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Select Case DataStatus
            Case DataStatus_e.NewData
                ' CType only succeeds when Conn really is a SqlConnection. Any other IDbConnection
                ' makes it throw InvalidCastException, and nothing here catches that exception.
                ' The point itself is passed to the data-access layer.
                IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddETDataPoint(CType(Conn, System.Data.SqlClient.SqlConnection), Me)
                Return True
        End Select
    End Function

#End Region

End Class
End Namespace
