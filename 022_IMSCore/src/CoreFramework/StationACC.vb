Option Strict On
Option Explicit On 
Imports ControllerEmulation.SharedLib

Namespace CoreFramework
''' <summary>
''' Represents an ACC for training purposes.
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class StationACC
    Inherits IMSCore.CoreFramework.Station
    Implements IACCStationProperties

    ''' <summary>
    ''' Per-field change flags, set with the Modified status outside loading.
    ''' </summary>
    Public FlowAlarmDelayChanged, FlowLimitPercentageChanged, MasterValve2Changed, WaterFlowChanged, FlowDesignationChanged As Boolean


    ''' <summary>
    ''' Defaults to 2. The setter clamps every assignment to the range 1 to 5.
    ''' </summary>
    Private m_Decoder_Power_Factor As Single = 2
    ''' <summary>
    ''' In seconds. Defaults to 60, and the setter clamps it to the range 15 to 5999.
    ''' </summary>
    Private m_ACC_Flow_Alarm_Delay As Integer = 60
    ''' <summary>
    ''' Defaults to 115. The setter clamps it to the range 110 to 300.
    ''' </summary>
    Private m_ACC_Flow_Limit_Percentage As Integer = 115
    ''' <summary>
    ''' Starts as FlowNotLearned, so the WaterFlow setter applies no minimum flow until the
    ''' designation becomes UseLearnedFlow.
    ''' </summary>
    Private m_ACC_Flow_Designation As ACCFlowDesignation_e = ACCFlowDesignation_e.FlowNotLearned


    Private m_Water_Flow As Single = 0
    ''' <summary>
    ''' Kept as an Integer. CInt(True) stores -1, and CBool of any nonzero value reads back as True.
    ''' </summary>
    Private m_ACC_MasterValve2 As Integer

    ''' <summary>
    ''' Both valve options start switched on for every new ACC.
    ''' </summary>
    Public Sub New()
        MasterValve = True
        MasterValve2 = True
    End Sub

    ''' <summary>
    ''' The power factor on the ACC decoders.  Default 2
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property DecoderPowerFactor() As Single Implements IACCStationProperties.DecoderPowerFactor

        Get
            Return m_Decoder_Power_Factor
        End Get

        Set(ByVal Value As Single)
            ' Out-of-range values are clamped, not rejected. For example, 0.5 is stored as 1 and 7
            ' is stored as 5.
            If Value < 1 Then
                Value = 1
            End If
            If Value > 5 Then
                Value = 5
            End If
            m_Decoder_Power_Factor = Value
            ' The value is stored before this check, so during initialization the field still
            ' changes but the station is not marked as modified.
            If Me.IsInitializing = True Then Exit Property

            ' Values assigned while loading from the database must not mark the station as
            ' modified.
            If (LoadStatusManager.IsLoading = False) Then
                Me.DataStatus = DataStatus_e.Modified
            End If

        End Set
    End Property

    ''' <summary>
    ''' The default flow alarm delay in seconds.  Default 60.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property FlowAlarmDelay() As Integer Implements IACCStationProperties.FlowAlarmDelay

        Get
            Return m_ACC_Flow_Alarm_Delay
        End Get

        Set(ByVal Value As Integer)
            ' For example, 10 is stored as 15 and 6000 is stored as 5999.
            If Value < 15 Then
                Value = 15
            End If
            If Value > 5999 Then
                Value = 5999
            End If
            m_ACC_Flow_Alarm_Delay = Value

            If Me.IsInitializing = True Then Exit Property

            If (LoadStatusManager.IsLoading = False) Then
                Me.DataStatus = DataStatus_e.Modified
                ' The per-field changed flag is set only together with the Modified status, never
                ' during loading or initialization.
                Me.FlowAlarmDelayChanged = True
            End If

        End Set
    End Property


    ''' <summary>
    ''' The percentage of stated flow at which this ACC is marked as out of flow.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property FlowLimitPercentage() As Integer Implements IACCStationProperties.FlowLimitPercentage

        Get
            Return m_ACC_Flow_Limit_Percentage
        End Get
        Set(ByVal Value As Integer)
            ' For example, 100 is stored as 110 and 400 is stored as 300.
            If Value < 110 Then
                Value = 110
            End If
            If Value > 300 Then
                Value = 300
            End If
            m_ACC_Flow_Limit_Percentage = Value

            If Me.IsInitializing = True Then Exit Property

            If (LoadStatusManager.IsLoading = False) Then
                Me.DataStatus = DataStatus_e.Modified
                Me.FlowLimitPercentageChanged = True
            End If

        End Set
    End Property


    ''' <summary>
    ''' Setting this to true will cause any ACC to open both main controls and decoders when the start keys are pressed. Setting this to false will cause the ACC to open just the decoder if they start key is pressed.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property MasterValve2() As Boolean Implements IACCStationProperties.MasterValve2

        Get
            Dim test As Boolean
            ' Reads back True for the -1 that the setter stores for True.
            test = CBool(m_ACC_MasterValve2)
            Return (test)
        End Get
        Set(ByVal Value As Boolean)
            ' CInt(True) is -1 and CInt(False) is 0.
            m_ACC_MasterValve2 = CInt(Value)

            If Me.IsInitializing = True Then Exit Property

            If (LoadStatusManager.IsLoading = False) Then
                Me.DataStatus = DataStatus_e.Modified

                Me.MasterValve2Changed = True
            End If

        End Set
    End Property


    ''' <summary>
    ''' Water Flow can be either set by this ACC being taught flow while the IC is in Sensor Mode,
    ''' or can be manually set by the user.  
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overrides Property WaterFlow() As Single
        Get
            Return m_Water_Flow
        End Get
        Set(ByVal Value As Single)

            ' During a load the value is stored as given, including zero or negative flows.
            If LoadStatusManager.IsLoading Then
                ' We're loading the data from the DB, so there is no need to validate anything.
                m_Water_Flow = Value
            Else

                ' A minimum flow is enforced only when the designation is UseLearnedFlow and the
                ' value is zero or less. Every other case stores the value unchanged.
                If m_ACC_Flow_Designation = ACCFlowDesignation_e.UseLearnedFlow Then
                    ' We are using the learned flow for this ACC.
                    If Value <= 0 Then
                        'Someone has tried to set the flow to an invalid value.
                        ' The water flow can never go less than this.
                        Select Case WaterFlowSetting

                            ' The minimum depends on WaterFlowSetting. A setting that is not
                            ' listed here leaves the previous flow in place.
                            Case ControllerEmulation.WaterFlowSetting_e.GPM
                                ' This double literal converts to the Single value 0.1.
                                m_Water_Flow = CSng(0.1000000014901161)

                            Case ControllerEmulation.WaterFlowSetting_e.GPH
                                m_Water_Flow = CSng(0.1000000014901161)

                            Case ControllerEmulation.WaterFlowSetting_e.LPM
                                ' This double literal converts to the Single value 0.4.
                                m_Water_Flow = CSng(0.4000000059604645)

                            Case ControllerEmulation.WaterFlowSetting_e.M3PH
                                m_Water_Flow = CSng(0.0227124709635973)

                        End Select
                    Else
                        m_Water_Flow = Value
                    End If
                Else
                    m_Water_Flow = Value
                End If


            End If

            ' The flow is stored before this check, so initialization changes the value without
            ' flagging the station as modified.
            If Me.IsInitializing = True Then Exit Property

            If (LoadStatusManager.IsLoading = False) Then
                Me.DataStatus = DataStatus_e.Modified
                Me.WaterFlowChanged = True
            End If


        End Set
    End Property

    ''' <summary>
    ''' Allows an ACD to be set to one of three different flow designations.  Custom is for a user entered
    ''' flow value. LearnedFlow is for if an ACC has been used in sensor mode. FlowNotLearned designates
    ''' if an ACC has never been set up and taught a flow.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property FlowDesignation() As ACCFlowDesignation_e Implements IACCStationProperties.FlowDesignation
        Get
            Return m_ACC_Flow_Designation
        End Get
        Set(ByVal Value As ACCFlowDesignation_e)
            ' While loading, the designation is taken as stored and no minimum flow is applied.
            If LoadStatusManager.IsLoading = False Then
                'We want to check and see if we are marking this ACC as using a learned flow.  If so,
                ' it wont have a legally set flow unless it has been taught.

                If Value = ACCFlowDesignation_e.UseLearnedFlow Then
                    ' The designation must be set before WaterFlow is reassigned below. Otherwise
                    ' the WaterFlow setter would not see UseLearnedFlow and would skip the
                    ' minimum.
                    m_ACC_Flow_Designation = Value
                    ' Reassigning a flow of zero or less through the setter replaces it with the
                    ' minimum for the current WaterFlowSetting.
                    If Me.WaterFlow <= 0 Then
                        Me.WaterFlow = Me.m_Water_Flow
                    End If
                Else
                    m_ACC_Flow_Designation = Value
                End If

            Else
                ' If we're loading, just set whatever is in the db
                m_ACC_Flow_Designation = Value
            End If

            If Me.IsInitializing = True Then Exit Property

            If (LoadStatusManager.IsLoading = False) Then
                Me.DataStatus = DataStatus_e.Modified
                Me.FlowDesignationChanged = True
            End If

        End Set
    End Property

End Class
End Namespace
