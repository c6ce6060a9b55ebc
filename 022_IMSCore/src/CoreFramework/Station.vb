' Holds the settings of one irrigation station: flow, cycle and soak timing, ET tuning values,
' controller link and map links. Each change marks the station as needing a database write, and
' that status is passed up to Controller.Site.System. WriteToDB later adds, modifies or deletes
' the row through IMMSSQL2005DBAccess. Before a station is populated, _IsInitializing or
' LoadStatusManager.IsLoading must be set so the load doesn't look like edits. The map members
' pair the station with Surveyor graphic items and a tree node. Clone builds a copy by reflection,
' going over public fields and then over properties.
Imports System.Xml.Serialization
Imports ControllerEmulation.SharedLib
Imports L337Toolkit
Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Imports GenericCommManager.mdlDeclarations
Imports ControllerEmulation

Namespace CoreFramework

    ''' <summary>
    ''' Most setters share one pattern: store the value, then set DataStatus to
    ''' ModifiedNotWrittenToDB only when _IsInitializing is False and LoadStatusManager.IsLoading is
    ''' False. The empty Then branch is what skips the marking while initializing.
    ''' </summary>
    <Serializable()> Public Class Station
        Implements IStationDeviceIMMS, ISystemDevice, IManualStationStart, SharedLib.IDataObject, ICloneable, ILinkableIMMSStationObject, ILinkableStationObject


        Private _StationID As Integer
        Private _SSGID As Integer = -1
        ''' <summary>
        ''' Backs LocalID and RowNumber, the "00"/"000" number formats, SafeName, and the zero-based
        ''' runtime index used in GetActivePrograms.
        ''' </summary>
        Private _RowNumber As Integer


        ''' <summary>
        ''' Many members dereference this with no null check: the DataStatus setter,
        ''' ControllerAddress_Readonly, ControllerID_Readonly and LocationGroupID_Readonly. A
        ''' station must have a Controller before those are used.
        ''' </summary>
        Private _Controller As ControllerBase


        Private _StationName As String


        ''' <summary>
        ''' Only the SafeName setter writes this; the SafeName getter builds its text from LocalID.
        ''' </summary>
        Private _StationSafeName As String = ""

        Private _WaterFlowUnit As FlowUnit_e

        Private _WaterFlow As Single
        Private _WaterAppliedMinutes As Single

        ''' <summary>
        ''' WaterFlow_GPM divides WaterFlow by 60 only when this is GPH and the system unit is GPM.
        ''' </summary>
        Private _WaterFlowSetting As WaterFlowSetting_e = WaterFlowSetting_e.GPM


        Private _MasterValve As Boolean = True



        ''' <summary>
        ''' CycleTime and SoakTime are read as minutes; CycleTimeSeconds and SoakTimeSeconds
        ''' multiply them by 60.
        ''' </summary>
        Private _CycleTime As Integer
        Private _SoakTime As Integer


        Private _ActiveFlag As Boolean


        Private _ModifiedFlag As Boolean


        ''' <summary>
        ''' Being Short, this can hold at most 32767 seconds.
        ''' </summary>
        Private _RuntimeInSeconds As Short

        ''' <summary>
        ''' Starts as NotWrittenToDB, so the first WriteToDB on a new station takes the add path.
        ''' </summary>
        Protected _DataStatus As DataStatus_e = DataStatus_e.NotWrittenToDB


        ''' <summary>
        ''' While True, the setters that follow the shared pattern store their value without marking
        ''' the station modified.
        ''' </summary>
        Private _IsInitializing As Boolean = False


        Private m_IsSSGMember As Boolean
        Private m_SSGMemberID As Integer


        ''' <summary>
        ''' ET tuning inputs with their starting values. Each one is exposed through a property that
        ''' marks the station modified when it changes.
        ''' </summary>
        Private ETTunedPlant As New Plant
        Private m_Maturity As ETCalc.ETCalc.eMaturity = ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT
        ''' <summary>
        ''' Now is read once, when the instance is built, so each station starts with its own
        ''' creation time.
        ''' </summary>
        Private startdate As Date = Now
        Private m_Sun As ETCalc.ETCalc.eSunExposure = ETCalc.ETCalc.eSunExposure.SUN_FULL
        Private m_Soil As ETCalc.ETCalc.eSoilType = ETCalc.ETCalc.eSoilType.SOIL_LOAM
        Private nozzle As ETCalc.ETCalc.eSprinklerType = ETCalc.ETCalc.eSprinklerType.ROTOR
        Private precip_rate As Double = 1.6
        Private m_Efficiency As Double = 1
        Private m_Deficit As Double = 0.1
        Private pctadjust As Integer = 100
        Private m_ProgramIndex As Integer = 0
        Private _slope As Integer = 0


        ''' <summary>
        ''' True by default. Setting CycleTime, SoakTime, Name or MasterValve outside initialization
        ''' and loading sets it again. Only the SendStationParameters setter sets it to another
        ''' value.
        ''' </summary>
        Private _bSendStationParameters As Boolean = True
        Private _cycleSoakMode As SharedLib.CycleSoakMode = CycleSoakMode.Manual


#Region "Map Stuff"

        Protected m_MapTreeNode As New System.Windows.Forms.TreeNode

        Protected m_oGraphicObjectRef As Object
        ''' <summary>
        ''' Its Count decides LinkStatus, and its LastObject is what GraphicObjectRef returns.
        ''' </summary>
        Protected m_oGraphicObjectRefs As New SMKeyedGraphicItemsCollection   'Collection of Surveyor graphic tool
        Protected m_bHasLinked As Boolean          'activation flags

#End Region

#Region "Properties"


        ''' <summary>
        ''' Plain get and set; unlike most settings, a change here doesn't mark the station
        ''' modified.
        ''' </summary>
        Public Property CycleSoadMode As CycleSoakMode Implements IStationDeviceIMMS.CycleSoadMode
            Get
                Return _cycleSoakMode
            End Get
            Set(ByVal value As CycleSoakMode)
                _cycleSoakMode = value
            End Set
        End Property

        Public Property SlopePct As Integer
            Get
                SlopePct = _slope
            End Get
            Set(ByVal value As Integer)
                ' The value is clamped to 0..50 before it is stored, so for example -5 is kept as
                ' 0 and 70 is kept as 50.
                If value < 0 Then
                    value = 0 'Can't have a negative slope
                ElseIf value > 50 Then
                    value = 50 '50 percent is plenty of slope
                End If
                _slope = value
                ' Marking is skipped while initializing or while LoadStatusManager reports
                ' loading, so populating from the database leaves DataStatus unchanged.
                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        ''' <summary>
        ''' The start date has no dirty marking, so changing it alone won't cause a database write.
        ''' </summary>
        Public Property MaturityStartDate As Date
            Get
                Return startdate
            End Get
            Set(ByVal value As Date)
                startdate = value
            End Set
        End Property
        Public Property ProgramIndex As Integer
            Get
                ProgramIndex = m_ProgramIndex
            End Get
            Set(ByVal value As Integer)
                m_ProgramIndex = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property


        Private m_ET As Double
        Public Property ETAmount As Double
            Get
                ETAmount = m_ET
            End Get
            Set(ByVal value As Double)
                m_ET = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public Property Plant As Plant
            Get
                Return ETTunedPlant
            End Get
            Set(ByVal value As Plant)
                ETTunedPlant = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public Property PrecipRate As Double
            Get
                Return precip_rate
            End Get
            Set(ByVal value As Double)
                precip_rate = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public Property Efficiency As Double
            Get
                Return m_Efficiency
            End Get
            Set(ByVal value As Double)
                m_Efficiency = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public Property Maturity As ETCalc.ETCalc.eMaturity
            Get
                Return m_Maturity
            End Get
            Set(ByVal value As ETCalc.ETCalc.eMaturity)
                m_Maturity = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public Property Sun As ETCalc.ETCalc.eSunExposure
            Get
                Return m_Sun
            End Get
            Set(ByVal value As ETCalc.ETCalc.eSunExposure)
                m_Sun = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public ReadOnly Property Slope As ETCalc.ETCalc.eSlope
            Get
                Dim etslope As ETCalc.ETCalc.eSlope
                ' Maps the clamped percentage onto ETCalc's bands: 0-3 flat, 4-6 low, 7-12 medium,
                ' 13 and up steep. For example, 5 gives SLOPE_LOW and 20 gives SLOPE_STEEP.
                Select Case SlopePct
                    Case 0 To 3
                        etslope = ETCalc.ETCalc.eSlope.SLOPE_FLAT
                    Case 4 To 6
                        etslope = ETCalc.ETCalc.eSlope.SLOPE_LOW
                    Case 7 To 12
                        etslope = ETCalc.ETCalc.eSlope.SLOPE_MEDIUM
                    ' SlopePct never goes above 50, so this band in practice covers 13 to 50.
                    Case 13 To 100
                        etslope = ETCalc.ETCalc.eSlope.SLOPE_STEEP
                End Select
                Return etslope
            End Get
        End Property

        Public Property Soil As ETCalc.ETCalc.eSoilType
            Get
                Return m_Soil
            End Get
            Set(ByVal value As ETCalc.ETCalc.eSoilType)
                m_Soil = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public Property SprinklerType As ETCalc.ETCalc.eSprinklerType
            Get
                Return nozzle
            End Get
            Set(ByVal value As ETCalc.ETCalc.eSprinklerType)
                nozzle = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public Property Deficit As Double
            Get
                Return m_Deficit
            End Get
            Set(ByVal value As Double)
                m_Deficit = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public Property EstimateTime As Integer
            Get
                ' Backed by m_EstimatedMinutes, which is declared after this property.
                Return m_EstimatedMinutes
            End Get
            Set(ByVal value As Integer)
                m_EstimatedMinutes = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property
        Private m_EstimatedMinutes As Integer

        Public Property PctETAdjustment As Integer
            Get
                Return pctadjust
            End Get
            Set(ByVal value As Integer)
                ' The branches are arranged differently from the other setters, but the value is
                ' stored on every path. The station is marked modified only when it is neither
                ' loading nor initializing, and the mark is set before the value is stored.
                If LoadStatusManager.IsLoading = False Then
                    If _IsInitializing Then
                        pctadjust = value
                    Else
                        Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                        pctadjust = value
                    End If
                Else
                    pctadjust = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Set this True before assigning loaded values and back to False afterwards; otherwise
        ''' each assignment marks the station modified and pushes that status to the system.
        ''' </summary>
        Public Property IsInitializing As Boolean
            Get
                Return _IsInitializing
            End Get
            Set(ByVal value As Boolean)
                _IsInitializing = value
            End Set
        End Property

        ''' <summary>
        ''' A single shared LoadStatusManager instance, common to every Station.
        ''' </summary>
        Public Shared Property MainDBStatus As LoadStatusManager = New LoadStatusManager

        Public Property SSGMemberID As Integer
            Get
                Return m_SSGMemberID
            End Get
            Set(ByVal Value As Integer)

                m_SSGMemberID = Value
            End Set
        End Property

        Public ReadOnly Property FullName As String
            Get
                ' Always pads to three digits, so LocalID 7 with the name "North" gives "(007)
                ' North".
                Return "(" & Format(LocalID, "000") & ") " & Name
            End Get
        End Property

        Public Function GetFormattedLocalID() As String
            ' Pads to two digits below 100 and to three digits from 100 on: 7 gives "07" and 123
            ' gives "123".
            If _RowNumber < 100 Then
                Return Format(_RowNumber, "00")
            Else
                Return Format(_RowNumber, "000")
            End If

        End Function

        Public Overrides Function ToString() As String
            ' Returns only the name, with no number prefix, unlike FullName and NumberAndName.
            Return _StationName
        End Function

        <System.ComponentModel.Browsable(False)> Public Property ModifiedFlag() As Boolean
            Get
                Return _ModifiedFlag
            End Get
            Set(ByVal Value As Boolean)
                _ModifiedFlag = Value
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> Public Property ActiveFlag() As Boolean
            Get
                Return _ActiveFlag
            End Get
            Set(ByVal Value As Boolean)
                _ActiveFlag = Value
                ' Unlike the other setters, this checks only IsLoading, so it marks the station
                ' modified even while _IsInitializing is True.
                If LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If

            End Set
        End Property


        Public Property WaterFlowUnit As FlowUnit_e Implements IStationDeviceIMMS.WaterFlowUnit
            Get
                Return _WaterFlowUnit
            End Get
            Set(ByVal value As FlowUnit_e)
                _WaterFlowUnit = value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If

            End Set
        End Property

        ''' <summary>
        ''' No dirty marking here, so this value changes without the station being flagged for
        ''' writing.
        ''' </summary>
        Public Property WaterAppliedMinutes As Single
            Get
                Return _WaterAppliedMinutes
            End Get

            Set(value As Single)
                _WaterAppliedMinutes = value
            End Set
        End Property

        Public Overridable Property WaterFlow As Single Implements IStationDeviceIMMS.WaterFlow
            Get
                Return _WaterFlow
            End Get
            Set(ByVal Value As Single)
                _WaterFlow = Value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> Public Property Controller() As ControllerBase
            Get
                Return _Controller
            End Get
            Set(ByVal Value As ControllerBase)
                _Controller = Value
            End Set
        End Property

#End Region

        Sub New()

            ' Clone relies on Activator.CreateInstance, which needs this public parameterless
            ' constructor on the runtime type.
            MyBase.New()
        End Sub


        Public Property CycleTime() As Integer Implements IStationDeviceIMMS.CycleTime
            Get
                Return _CycleTime
            End Get
            Set(ByVal Value As Integer)
                _CycleTime = Value
                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                    ' Besides the database mark, a changed cycle time also flags the station
                    ' parameters to be sent again.
                    _bSendStationParameters = True

                End If

            End Set
        End Property


        Public Property SoakTime() As Integer Implements IStationDeviceIMMS.SoakTime
            Get
                Return _SoakTime
            End Get
            Set(ByVal Value As Integer)
                _SoakTime = Value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                    _bSendStationParameters = True
                End If
            End Set
        End Property

        Public Property SendStationParameters As Boolean
            Get
                Return _bSendStationParameters
            End Get
            Set(ByVal value As Boolean)
                _bSendStationParameters = value
                ' Even setting the flag to False marks the station modified when it is neither
                ' initializing nor loading.
                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property


        Public Property StationID() As Integer Implements IStationDeviceIMMS.StationID
            Get
                Return _StationID
            End Get
            Set(ByVal Value As Integer)
                _StationID = Value
            End Set
        End Property

        Public Property Name() As String Implements IStationDeviceIMMS.Name
            Get
                Return _StationName
            End Get
            Set(ByVal Value As String)
                _StationName = Value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                    _bSendStationParameters = True
                End If
            End Set
        End Property

        Public Property SafeName() As String Implements IStationDeviceIMMS.SafeName
            Get
                ' The result depends only on LocalID, for example "STATION 007" for station 7,
                ' whatever was last passed to the setter.
                Return "STATION " & Format(LocalID, "000")
            End Get
            Set(ByVal Value As String)
                _StationSafeName = Value
            End Set
        End Property

        Public ReadOnly Property TypeName() As String Implements IStationDeviceIMMS.TypeName
            Get
                Return "Station"
            End Get
        End Property

        Public Property SSGID() As Integer Implements IStationDeviceIMMS.SSGID
            Get
                Return _SSGID
            End Get
            Set(ByVal Value As Integer)
                _SSGID = Value
            End Set
        End Property
        Public ReadOnly Property RowNumber() As Integer Implements IStationDeviceIMMS.RowNumber
            Get
                Return _RowNumber
            End Get
        End Property


        <System.ComponentModel.Browsable(False)> Public Property IsSSGMember() As Boolean
            Get
                Return m_IsSSGMember
            End Get
            Set(ByVal Value As Boolean)
                m_IsSSGMember = Value
            End Set
        End Property

        Public Property MasterValve() As Boolean Implements IStationDeviceIMMS.MasterValve
            Get
                Return _MasterValve
            End Get
            Set(ByVal Value As Boolean)
                _MasterValve = Value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                    _bSendStationParameters = True
                End If



            End Set
        End Property

        Public Property LocalID() As Short Implements IStationDeviceIMMS.LocalID
            Get
                ' CShort throws an OverflowException if _RowNumber is above 32767.
                Return CShort(_RowNumber)
            End Get
            Set(ByVal value As Short)
                _RowNumber = value
            End Set
        End Property

        Public ReadOnly Property CycleTimeSeconds() As Integer Implements IStationDeviceIMMS.CycleTimeSeconds
            Get
                ' CycleTime 5 gives 300 seconds.
                Return (CycleTime * 60)
            End Get

        End Property

        Public ReadOnly Property SoakTimeSeconds() As Integer Implements IStationDeviceIMMS.SoakTimeSeconds
            Get
                Return (SoakTime * 60)
            End Get

        End Property

        Public ReadOnly Property DeviceID() As Integer Implements GenericCommManager.mdlDeclarations.ISystemDevice.DeviceID
            Get
                Return StationID
            End Get
        End Property

        Public ReadOnly Property DeviceType() As DeviceType_e Implements ISystemDevice.DeviceType
            Get
                ' A StationACC instance reports its own device type; every other instance reports
                ' Station.
                If TypeOf Me Is StationACC Then
                    Return DeviceType_e.StationACC
                Else
                    Return DeviceType_e.Station
                End If

            End Get
        End Property


        Public Property WaterFlowSetting() As WaterFlowSetting_e Implements IStationDeviceIMMS.WaterFlowSetting
            Get
                Return _WaterFlowSetting
            End Get
            Set(ByVal Value As WaterFlowSetting_e)
                _WaterFlowSetting = Value

                If _IsInitializing Then
                ElseIf LoadStatusManager.IsLoading = False Then
                    Me.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                End If
            End Set
        End Property

        Public Property RuntimeInSeconds() As Short Implements IManualStationStart.RuntimeInSeconds
            Get
                Return _RuntimeInSeconds
            End Get
            Set(ByVal Value As Short)
                _RuntimeInSeconds = Value
            End Set
        End Property


        Public ReadOnly Property NumberAndName() As String Implements IStationDeviceIMMS.NumberAndName
            Get
                Dim strNameAndNumber As String
                ' IIf evaluates both branches, but only the chosen one is used: 7 gives "(07) "
                ' plus Name and 123 gives "(123) " plus Name.
                strNameAndNumber = "(" & IIf(LocalID < 100, Format(LocalID, "00"), LocalID) & ") " & Name
                Return strNameAndNumber
            End Get
        End Property

        Public Property DataStatus() As DataStatus_e Implements SharedLib.IDataObject.DataStatus
            Get
                Return _DataStatus
            End Get
            Set(ByVal value As DataStatus_e)
                ' The change is accepted only if IMMSTools.IsNewstatusValid allows moving from the
                ' current status to the new one; otherwise the status stays as it was.
                If IMMSTools.IsNewstatusValid(_DataStatus, value) Then
                    _DataStatus = value
                    Select Case _DataStatus
                        Case DataStatus_e.NotWrittenToDB, DataStatus_e.ModifiedNotWrittenToDB, DataStatus_e.NeedsToBeDeleted
                            ' Any pending status (new, modified or to be deleted) also marks the
                            ' owning system as modified, so a save at system level reaches this
                            ' station. This needs Controller, Site and System to be non-null.
                            Me.Controller.Site.System.DataStatus = DataStatus_e.ModifiedNotWrittenToDB
                    End Select
                End If
            End Set
        End Property
        Public Sub SetDataStatus(ByVal ds As SharedLib.DataStatus_e)
            Try
                ' Skips the validity check that the DataStatus setter uses, and acts only on a
                ' real change. The status is stored before the system is marked, so if the
                ' Controller chain throws, the new status is kept and the error is swallowed.
                If Me._DataStatus <> ds Then
                    Me._DataStatus = ds
                    Controller.Site.System.DataStatus = SharedLib.DataStatus_e.ModifiedNotWrittenToDB
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Function GetFlowUnits() As FlowUnit_e Implements ISystemDevice.GetFlowUnits
            Try
                ' Reads the unit from the controller's system rather than from _WaterFlowUnit. On
                ' any error it returns the enum's default value.
                Return Controller.Site.System.WaterFlowUnit
            Catch ex As Exception
            End Try
        End Function

        Public ReadOnly Property WaterFlow_GPM As Single Implements IStationDeviceIMMS.WaterFlow_GPM
            Get
                Try
                    ' With no controller this branch returns nothing, so the property yields 0.
                    ' The same happens for a system unit not listed below, or for any exception.
                    If Controller Is Nothing Then
                    ElseIf TypeOf Controller Is BController Then
                        Select Case Controller.Site.System.WaterFlowUnit
                            Case FlowUnit_e.GPM
                                ' A station set to GPH with WaterFlow 120 returns 2.
                                If WaterFlowSetting = WaterFlowSetting_e.GPH Then
                                    Return WaterFlow / 60
                                Else
                                    Return WaterFlow
                                End If
                            Case FlowUnit_e.Liters
                                ' Converts by a fixed factor, so a WaterFlow of 10 returns about
                                ' 2.642.
                                Return WaterFlow * 0.2642007926023778
                            Case FlowUnit_e.CubicMeters
                                ' Converts by a fixed factor, so a WaterFlow of 1 returns about
                                ' 4.403.
                                Return WaterFlow * 4.40286753930247
                        End Select
                    Else
                        ' Controllers that are not BController get the stored WaterFlow with no
                        ' conversion.
                        Return WaterFlow
                    End If
                Catch ex As Exception
                End Try
            End Get
        End Property
        Public Function RefreshFromDB(ByRef conn As IDbConnection) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

        End Function

        Public Function RefreshFromDB(ByRef conn As IDbConnection, ByVal getParam As Object) As Boolean Implements SharedLib.IDataObject.RefreshFromDB

        End Function

        ''' <summary>
        ''' The action depends on _DataStatus; any status other than these three writes nothing.
        ''' This method does not reset _DataStatus, and an error from the database calls makes it
        ''' return False.
        ''' </summary>
        Public Function WriteToDB(ByRef Conn As IDbConnection) As Boolean Implements SharedLib.IDataObject.WriteToDB
            Try

                Select Case _DataStatus
                    Case DataStatus_e.NotWrittenToDB
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddStation(Conn, Me, False)
                    Case DataStatus_e.NeedsToBeDeleted
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteStation(Conn, Me)
                    Case DataStatus_e.ModifiedNotWrittenToDB
                        IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyStation(Conn, Me)

                End Select
                ' Reached after any of the three calls completes, and also when the status matched
                ' none of them.
                Return True

            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Try
                ' Creates an empty object of the runtime type, so a subclass is cloned as that
                ' subclass.
                Dim obj As Object = Activator.CreateInstance(Me.GetType)
                Dim i As Integer = 0
                Dim j As Integer
                Dim jInterface As Type
                Dim iInterface As Type
                Dim f As Reflection.FieldInfo
                ' Both arrays come from the same runtime type, so entry i of destinationfields is
                ' paired with field i of this object by position. GetFields with no binding flags
                ' returns only public instance fields.
                Dim destinationfields As Reflection.FieldInfo() = obj.GetType.GetFields
                Dim myObjectField As ICloneable
                Dim item As Object
                Dim sourceList As IEnumerable
                Dim targetListInterface As Type
                Dim targetDictionaryInterface As Type
                Dim destinationIEnumerable As Type
                Dim targetList As IList
                Dim targetDictionary As IDictionary
                Dim entry As DictionaryEntry
                Dim myObjectEntry As ICloneable

                For Each f In Me.GetType.GetFields()

                    'If the new field is cloneable, use its clone method
                    iInterface = f.FieldType.GetInterface("ICloneable", True)
                    If Not iInterface Is Nothing Then

                        ' If the field holds Nothing, Clone throws. The inner handler reports the
                        ' error and the loop goes on to the next field.
                        myObjectField = DirectCast(f.GetValue(Me), ICloneable)
                        Try
                            destinationfields(i).SetValue(obj, myObjectField.Clone())
                        Catch ex As Exception
                            Dim myHandler As New UnexpectedExceptionHandler("IMMSSystem")
                            myHandler.HandleException(ex, True)
                        End Try

                    Else
                        'Else copy the value directly
                        Try
                            destinationfields(i).SetValue(obj, f.GetValue(Me))
                        Catch ex As Exception
                            Dim myHandler As New UnexpectedExceptionHandler("IMMSSystem")
                            myHandler.HandleException(ex, True)
                        End Try
                    End If

                    'Check if the field implements the IEnumerable interface
                    destinationIEnumerable = f.FieldType.GetInterface("IEnumerable", True)
                    If Not destinationIEnumerable Is Nothing Then
                        sourceList = f.GetValue(Me)
                        targetListInterface = destinationfields(i).FieldType.GetInterface("IList", True)
                        targetDictionaryInterface = destinationfields(i).FieldType.GetInterface("IDictionary", True)
                        j = 0

                        If Not targetListInterface Is Nothing Then
                            ' Items are written back by position j into the list now held by the
                            ' clone. That list must already have at least as many items as the
                            ' source, and items that are not cloneable are left as copied.
                            targetList = destinationfields(i).GetValue(obj)
                            For Each item In sourceList
                                iInterface = item.GetType.GetInterface("ICloneable", True)
                                If Not iInterface Is Nothing Then
                                    myObjectField = DirectCast(item, ICloneable)
                                    targetList(j) = myObjectField.Clone()
                                End If
                                j = j + 1
                            Next
                        ElseIf Not targetDictionaryInterface Is Nothing Then
                            targetDictionary = destinationfields(i).GetValue(obj)
                            j = 0
                            For Each item In sourceList
                                ' Each item must be a DictionaryEntry, as enumerating a
                                ' non-generic IDictionary yields. Keys are reused and only values
                                ' that implement ICloneable are replaced with clones.
                                entry = item
                                iInterface = entry.Value.GetType.GetInterface("ICloneable", True)

                                If Not iInterface Is Nothing Then
                                    myObjectEntry = DirectCast(entry.Value, ICloneable)
                                    targetDictionary(entry.Key) = myObjectEntry.Clone()
                                End If
                                j = j + 1
                            Next
                        End If
                    End If
                    'Else leave the original value
                    i = i + 1
                Next


                ' The property pass has its own Try, so a failure here is reported but the clone
                ' built so far is still returned.
                Try
                    Dim f2 As Reflection.PropertyInfo
                    ' Paired by index with this object's properties, in the same way as the
                    ' fields.
                    Dim destinationProperties As Reflection.PropertyInfo() = obj.GetType.GetProperties()
                    i = 0
                    'Check all the properties
                    For Each f2 In Me.GetType.GetProperties()

                        ' Skips the default indexer, because GetValue with no index arguments
                        ' would fail on it.
                        If f2.Name <> "Item" Then
                            jInterface = f2.PropertyType.GetInterface("ICloneable", True)
                            If Not jInterface Is Nothing Then
                                Dim cloneable As ICloneable = DirectCast(f2.GetValue(Me, Nothing), ICloneable)
                                ' Only writable properties are set, and their setters run on the
                                ' clone, so rules such as the SlopePct clamp and the DataStatus
                                ' marking apply to the copied values.
                                If f2.CanWrite Then
                                    Try
                                        destinationProperties(i).SetValue(obj, cloneable.Clone, Nothing)
                                    Catch ex As Exception
                                        Dim myHandler As New UnexpectedExceptionHandler("IMMSSystem")
                                        myHandler.HandleException(ex, True)
                                    End Try
                                End If
                            Else
                                If f2.CanWrite Then
                                    Try
                                        destinationProperties(i).SetValue(obj, f2.GetValue(Me, Nothing), Nothing)
                                    Catch ex As Exception
                                        Dim myHandler As New UnexpectedExceptionHandler("IMMSSystem")
                                        myHandler.HandleException(ex, True)
                                    End Try
                                End If

                            End If

                            destinationIEnumerable = f2.PropertyType.GetInterface("IEnumerable", True)
                            If Not destinationIEnumerable Is Nothing Then
                                sourceList = f2.GetValue(Me, Nothing)
                                targetListInterface = destinationProperties(i).PropertyType.GetInterface("IList", True)
                                targetDictionaryInterface = destinationProperties(i).PropertyType.GetInterface("IDictionary", True)
                                j = 0
                                If Not targetListInterface Is Nothing Then
                                    targetList = destinationProperties(i).GetValue(obj, Nothing)
                                    For Each item In sourceList
                                        jInterface = item.GetType.GetInterface("ICloneable", True)
                                        If Not jInterface Is Nothing Then
                                            myObjectField = DirectCast(item, ICloneable)
                                            targetList(j) = myObjectField.Clone()
                                        End If
                                        j = j + 1
                                    Next
                                ElseIf Not targetDictionaryInterface Is Nothing Then
                                    targetDictionary = destinationProperties(i).GetValue(obj, Nothing)
                                    j = 0
                                    For Each item In sourceList
                                        entry = item
                                        jInterface = entry.Value.GetType.GetInterface("ICloneable", True)
                                        If Not jInterface Is Nothing Then
                                            myObjectEntry = DirectCast(entry.Value, ICloneable)
                                            targetDictionary(entry.Key) = myObjectEntry.Clone()
                                        End If
                                        j = j + 1
                                    Next
                                End If
                            End If
                        End If
                        'Else leave the original value
                        i = i + 1
                    Next
                Catch ex As Exception
                    Dim myHandler As New UnexpectedExceptionHandler("IMMSSystem")
                    myHandler.HandleException(ex, True)
                End Try

                ' If the outer Try fails, the function returns Nothing instead of a partial
                ' object.
                Return obj
            Catch ex As Exception
            End Try
        End Function
        Public Function GetName() As String Implements ILinkableIMMSStationObject.GetName
            ' Map linking labels the station with the padded "(007) Name" form.
            Return Me.FullName
        End Function
        Public Function GetMapText() As String Implements ILinkableIMMSStationObject.GetMapText
            Try
                ' Controller address 3 and station 7 give "3-7". With no controller the exception
                ' is swallowed and Nothing is returned.
                Return Controller.ControllerAddress & "-" & StationAddress_Readonly
            Catch ex As Exception
            End Try

        End Function

#Region "ILinkableIMMSStationObject"

        Public ReadOnly Property GraphicObjectRef As Object Implements ILinkableIMMSStationObject.GraphicObjectRef
            Get
                ' When several graphic items are linked, only the last one in the collection is
                ' returned.
                Return m_oGraphicObjectRefs.LastObject
            End Get

        End Property

        Public Property GraphicObjectRefs As SMKeyedGraphicItemsCollection Implements ILinkableIMMSStationObject.GraphicObjectRefs
            Get
                Return m_oGraphicObjectRefs
            End Get
            Set(value As SMKeyedGraphicItemsCollection)
                m_oGraphicObjectRefs = value
            End Set
        End Property


        Public ReadOnly Property Key As String Implements ILinkableIMMSStationObject.Key
            Get
                ' The station key prefix joined with StationID; for example, ID 42 gives the
                ' prefix followed by "42".
                Return CentralObjectKeys.StationKey & StationID
            End Get

        End Property

        Public ReadOnly Property LinkStatus As Boolean Implements ILinkableIMMSStationObject.LinkStatus
            Get
                ' True as soon as at least one graphic item is linked.
                Return (m_oGraphicObjectRefs.Count > 0)
            End Get
        End Property

        Public Property MapTreeNode As System.Windows.Forms.TreeNode Implements ILinkableIMMSStationObject.MapTreeNode
            Get
                Return m_MapTreeNode
            End Get

            Set(value As System.Windows.Forms.TreeNode)
                m_MapTreeNode = value
            End Set
        End Property

        Public ReadOnly Property ControllerAddress_Readonly() As Integer Implements ILinkableStationObject.ControllerAddress_Readonly
            Get
                ' No Try here, so a station without a Controller raises NullReferenceException to
                ' the caller.
                Return Controller.ControllerAddress
            End Get
        End Property

        Public ReadOnly Property ControllerID_Readonly() As Integer Implements ILinkableStationObject.ControllerID_Readonly
            Get
                Return Controller.ControllerID
            End Get
        End Property

        Public Function GetStationName() As String Implements ILinkableStationObject.GetStationName
            Return Name
        End Function

        Public Function GetStationNumber() As Integer
            ' Returns LocalID widened from Short to Integer.
            Return LocalID
        End Function

        Public ReadOnly Property IsInUse As Boolean Implements ILinkableStationObject.IsInUse
            Get
                ' Returns a constant True, whatever the station's settings.
                Return True
            End Get
        End Property

        Public ReadOnly Property LocationGroupID_Readonly() As Integer Implements ILinkableStationObject.LocationGroupID_Readonly
            Get
                ' The location group is the SiteID of the controller's site.
                Return Controller.Site.SiteID
            End Get
        End Property
        Public ReadOnly Property ManagementGroupID_Readonly() As Integer Implements ILinkableStationObject.ManagementGroupID_Readonly
            Get
                ' A constant, with no dependence on the station's data.
                Return -1
            End Get
        End Property

        Public ReadOnly Property StationAddress_Readonly() As Integer Implements ILinkableStationObject.StationAddress_Readonly
            Get
                Return LocalID
            End Get
        End Property

        Public Function GetActivePrograms() As System.Collections.ArrayList
            Try

                Dim Programs As New ArrayList()
                ' Walks every program on this station's controller and keeps those that give this
                ' station a scaled runtime.
                For Each prog As ProgramBase In Controller.ProgramsList
                    ' Runtimes is indexed from zero and station numbers from one, so station 1
                    ' reads item 0. LocalID 0 gives index -1, which throws, and the method then
                    ' returns Nothing.
                    If prog.Runtimes.Item(LocalID - 1).GetScaledRuntimInSeconds > 0 Then
                        ' The Contains check keeps a program from being added twice if it appears
                        ' more than once in ProgramsList.
                        If Programs.Contains(prog) = False Then
                            Programs.Add(prog)
                        End If
                    End If
                Next
                Return Programs
            Catch ex As Exception
            End Try

        End Function

        Public Function GetSprinklerType() As String Implements ILinkableStationObject.GetSprinklerType
            Try
                Dim conv As New ETEnumStringConversion()
                ' Converts the ETCalc sprinkler enum to its display string; on any error the
                ' method returns Nothing.
                Return conv.GetSprinklerString(SprinklerType)
            Catch ex As Exception
            End Try
        End Function


        Public Function GetStationFlow() As Single Implements ILinkableStationObject.GetStationFlow
            Try
                ' WaterFlow is the stored value without the unit conversion that WaterFlow_GPM
                ' applies.
                Return WaterFlow
            Catch ex As Exception
            End Try
        End Function

        Public Function GetCentralObjectType() As Fenlazo.Surveyor.SurveyorGraphics.Tools.SMDeclarations.CentralObjectTypes

            ' Each branch, including Case Else, returns RotoSpray, so the result is the same for
            ' every SprinklerType.
            Select Case Me.SprinklerType
                Case ETCalc.ETCalc.eSprinklerType.BUBBLER, ETCalc.ETCalc.eSprinklerType.DRIP
                    Return SMDeclarations.CentralObjectTypes.RotoSpray
                Case ETCalc.ETCalc.eSprinklerType.SPRAY
                    Return SMDeclarations.CentralObjectTypes.RotoSpray
                Case ETCalc.ETCalc.eSprinklerType.MP_ROTATOR
                    Return SMDeclarations.CentralObjectTypes.RotoSpray
                Case ETCalc.ETCalc.eSprinklerType.SPRAY
                    Return SMDeclarations.CentralObjectTypes.RotoSpray
                Case ETCalc.ETCalc.eSprinklerType.ROTOR
                    Return SMDeclarations.CentralObjectTypes.RotoSpray
                Case Else
                    Return SMDeclarations.CentralObjectTypes.RotoSpray
            End Select


        End Function


#End Region

    End Class
End Namespace
