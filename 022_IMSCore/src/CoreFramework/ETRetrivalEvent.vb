Option Strict On
Option Explicit On 
Imports ControllerEmulation.SharedLib
Namespace CoreFramework
''' <summary>
''' One ET retrieval result from a controller. It holds accumulations, the rolling rate and weather
''' readings. Only new events are written to the database.
''' </summary>
<Serializable()> Public Class ETRetrivalEvent
    Implements ControllerEmulation.SharedLib.IDataObject
#Region " Data Structures "

    ''' <summary>
    ''' Stays 0 until assigned.
    ''' </summary>
    Private m_ID As Integer

    ''' <summary>
    ''' Gets or sets the ID of this ETRetrivalEvent.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
    End Property
    Private m_Controller As ControllerBase

    ''' <summary>
    ''' Gets or sets the Controller that this ETRetrivalEvent belongs to.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Controller() As ControllerBase
        Get
            Return m_Controller
        End Get
        Set(ByVal Value As ControllerBase)
            m_Controller = Value
        End Set
    End Property
    Private m_ETMode As ControllerEmulation.SharedLib.ETMode

    ''' <summary>
    ''' Gets or sets the MODES ET Mode type
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property ETMode() As ControllerEmulation.SharedLib.ETMode
        Get
            Return m_ETMode
        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.ETMode)
            m_ETMode = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the local time at which the event object was created.
    ''' </summary>
    Private m_RetrieveTime As DateTime = Now()

    ''' <summary>
    ''' Gets or sets the retrieve time.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property RetrieveTime() As DateTime
        Get
            Return m_RetrieveTime
        End Get
        Set(ByVal Value As DateTime)
            m_RetrieveTime = Value
        End Set
    End Property
    Private m_ETAccumulation As Double

    ''' <summary>
    ''' Gets or sets the ET accumulation.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property ETAccumulation() As Double
        Get
            Return m_ETAccumulation
        End Get
        Set(ByVal Value As Double)
            m_ETAccumulation = Value
        End Set
    End Property
    Private m_RainAccumulation As Double

    ''' <summary>
    ''' Gets or sets Rain collector accumulation.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property RainAccumulation() As Double
        Get
            Return m_RainAccumulation
        End Get
        Set(ByVal Value As Double)
            m_RainAccumulation = Value
        End Set
    End Property
    Private m_RollingETRate As Double

    ''' <summary>
    ''' Gets or sets the rolling ET rate.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property RollingETRate() As Double
        Get
            Return m_RollingETRate
        End Get
        Set(ByVal Value As Double)
            m_RollingETRate = Value
        End Set
    End Property

    Private m_CommActionType As GenericCommManager.mdlDeclarations.CommActionType_e
    ''' <summary>
    ''' Gets or sets the Communication action type.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property CommActionType() As GenericCommManager.mdlDeclarations.CommActionType_e
        Get
            Return m_CommActionType
        End Get
        Set(ByVal Value As GenericCommManager.mdlDeclarations.CommActionType_e)
            m_CommActionType = Value
        End Set
    End Property

    Private m_Temp As Double
    ''' <summary>
    ''' Gets or sets the temperature.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Temp() As Double
        Get
            Return m_Temp
        End Get
        Set(ByVal Value As Double)
            m_Temp = Value
        End Set
    End Property

    Private m_Humidity As Double
    ''' <summary>
    ''' Gets or sets the humidity.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Humidity() As Double
        Get
            Return m_Humidity
        End Get
        Set(ByVal Value As Double)
            m_Humidity = Value
        End Set
    End Property

    Private m_Solar As Double
    ''' <summary>
    ''' Gets or sets the solar radiation intensity.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Solar() As Double
        Get
            Return m_Solar
        End Get
        Set(ByVal Value As Double)
            m_Solar = Value
        End Set
    End Property

    Private m_WindHour As Integer

    Public Property WindHour() As Integer
        Get
            Return m_WindHour
        End Get
        Set(ByVal Value As Integer)
            m_WindHour = Value
        End Set
    End Property

    Private m_WindMinute As Integer
    Public Property WindMinute() As Integer
        Get
            Return m_WindMinute
        End Get
        Set(ByVal Value As Integer)
            m_WindMinute = Value
        End Set
    End Property

    Private m_Revision As String

    ''' <summary>
    ''' Gets or sets the revision number of the IC that returned this ET retrieval event.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Revision() As String
        Get
            Return m_Revision
        End Get
        Set(ByVal Value As String)
            m_Revision = Value
        End Set
    End Property
#End Region

#Region "IDataObject Interface"


    ''' <summary>
    ''' Starts as NewData. The setter accepts any value without validation and without notifying a
    ''' parent.
    ''' </summary>
    Private m_DataStatus As DataStatus_e = DataStatus_e.NewData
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

    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Dim errHandler As L337Toolkit.UnexpectedExceptionHandler
        Try
            ' Only NewData writes anything. Modified and DeletePending return False without
            ' touching the database.
            Select Case Me.DataStatus
                Case DataStatus_e.NewData
                    ' CType throws InvalidCastException if Conn is not a SqlConnection.
                    Return CBool(IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddETRetrievalEvent(CType(Conn, System.Data.SqlClient.SqlConnection), Me))
                Case DataStatus_e.Modified

                Case DataStatus_e.DeletePending

            End Select
        Catch ex As Exception
            ' Exceptions go to the handler, and the function then returns False.
            errHandler = New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")

            errHandler.HandleException(ex, True)

        End Try
    End Function

#End Region

End Class
End Namespace
