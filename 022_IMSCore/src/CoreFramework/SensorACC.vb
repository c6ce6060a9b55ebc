' Extends Sensor with the settings of an ACC controller sensor and its collection of responses.
' Setters of the settings that affect what is sent mark the sensor Updated and set SendSensor to
' True, unless LoadStatusManager reports a load in progress. A few flags are stored without either
' effect. The controller constructor links the response collection to the controller and this
' sensor, and it can hand out sequential sensor IDs from a counter the caller holds.
Imports ControllerEmulation.SharedLib

Namespace CoreFramework
    <Serializable()> Public Class SensorACC
        Inherits Sensor
        Implements ControllerEmulation.SharedLib.IACCSensor

        ''' <summary>
        ''' Created empty for the parameterless constructor; the controller constructor replaces it
        ''' with a collection built for that controller and sensor.
        ''' </summary>
        Private mSensorResponses As New ACCSensorResponses

        ''' <summary>
        ''' The Controller property below reads and writes this field, not Sensor's own controller
        ''' field, which is what Sensor.DataStatus uses to reach the site.
        ''' </summary>
        Private mController As ACCController
        Private mLiveRelay As Integer
        Private mAssignedToMasterModule As Boolean
        Private mIsFilterOn As Boolean
        Private mIsClickType As Boolean
        Private mIsFor20MALoop As Boolean
        Private mblnIsPortA As Boolean = True
        Private mintDOM_ID As Integer
        Private mblnNotSetPortB As Boolean = False
        Private mSensorLocationID As SensorLocationType = SensorLocationType.Controller
        ''' <summary>
        ''' Protected, so subclasses can set the flag directly without the status change the
        ''' property makes.
        ''' </summary>
        Protected mblnSendSensor As Boolean = True


        Public Overloads Property SendSensor As Boolean
            Get
                Return mblnSendSensor
            End Get
            Set(value As Boolean)
                mblnSendSensor = value
                ' Setting the flag, even to False, marks the sensor Updated outside a load.
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Updated
            End Set
        End Property

        Public Overloads Property Address() As Integer Implements IACCSensor.Address
            Get
                Return mLiveRelay
            End Get
            Set(value As Integer)
                mLiveRelay = value
                ' In a single-line If, every statement after the colon belongs to the Then part,
                ' so the status change and SendSensor = True both happen only outside a load. The
                ' address is held in mLiveRelay.
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Updated : SendSensor = True
            End Set
        End Property

        Public Overloads Property SensorLocation() As SensorLocationType Implements IACCSensor.SensorLocation

            Get
                Return Me.mSensorLocationID
            End Get
            Set(value As SensorLocationType)
                Me.mSensorLocationID = value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Updated : SendSensor = True
            End Set
        End Property

        Public Overloads Property IsPortA As Boolean Implements IACCSensor.IsPortA
            Get
                Return mblnIsPortA
            End Get
            Set(value As Boolean)
                mblnIsPortA = value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Updated : SendSensor = True
            End Set
        End Property

        Public Overloads Property AssignedToMasterModule() As Boolean
            Get
                Return mAssignedToMasterModule
            End Get

            Set(ByVal Value As Boolean)
                mAssignedToMasterModule = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Updated : SendSensor = True
            End Set
        End Property

        Public Overloads Property DOM_ID As Integer
            Get
                Return mintDOM_ID
            End Get

            Set(ByVal Value As Integer)
                mintDOM_ID = Value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Updated : SendSensor = True
            End Set
        End Property

        Public Overloads Property IsFilterOn() As Boolean
            Get
                Return mIsFilterOn
            End Get

            Set(ByVal Value As Boolean)
                ' IsFilterOn, IsClickType and IsFor20MALoop change neither DataStatus nor
                ' SendSensor.
                mIsFilterOn = Value
            End Set
        End Property

        Public Overloads Property IsClickType() As Boolean
            Get
                Return mIsClickType
            End Get

            Set(ByVal Value As Boolean)
                mIsClickType = Value
            End Set
        End Property

        Public Overloads Property IsFor20MALoop() As Boolean
            Get
                Return mIsFor20MALoop
            End Get

            Set(ByVal Value As Boolean)
                mIsFor20MALoop = Value
            End Set
        End Property

        Public Overloads Property SensorResponses() As ACCSensorResponses
            Get

                Return mSensorResponses
            End Get

            Set(ByVal value As ACCSensorResponses)
                ' Only replacing the whole collection marks the sensor changed; adding to or
                ' removing from the existing collection does not pass through this setter.
                mSensorResponses = value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Updated : SendSensor = True
            End Set
        End Property

        Public Overloads Property Controller() As ACCController
            Get
                Return mController
            End Get
            Set(ByVal Value As ACCController)
                mController = Value
            End Set
        End Property

#Region " Constructor"
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' nextID and nextSRSID are ByRef counters held by the caller.
        ''' </summary>
        Public Sub New(ByVal ctlr As ACCController, Optional ByRef nextID As Integer = -1, Optional ByRef nextSRSID As Integer = -1)
            MyBase.New()
            mController = ctlr

            ' nextSRSID is handed to the response collection together with the controller and this
            ' sensor.
            mSensorResponses = New ACCSensorResponses(ctlr, Me, nextSRSID)

            ' With the default -1, SensorID is left at 0. Otherwise the sensor takes the current
            ' value and the caller's counter moves on: nextID 5 gives SensorID 5 and leaves the
            ' caller's variable at 6.
            If nextID <> -1 Then
                SensorID = nextID
                nextID += 1
            End If

        End Sub

#End Region

#Region " Properties"
        Public ReadOnly Property PortLetter() As Char Implements IACCSensor.PortLetter
            Get
                ' PortNotSet takes precedence: when it is True the letter is '-' whatever IsPortA
                ' holds; otherwise the letter is 'A' or 'B'.
                If PortNotSet = True Then
                    Return "-"c
                End If

                ' IIf returns Object, which is converted to the Char return type.
                Return IIf(IsPortA = True, "A", "B")
            End Get
        End Property

        Public Property PortNotSet() As Boolean Implements IACCSensor.PortNotSet
            Get
                Return mblnNotSetPortB
            End Get
            Set(ByVal value As Boolean)
                mblnNotSetPortB = value
                If Not LoadStatusManager.IsLoading Then DataStatus = DataStatus_e.Updated : SendSensor = True
            End Set
        End Property

#End Region

    End Class
End Namespace
