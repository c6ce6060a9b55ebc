' Groups up to four stations into one device that the controller and database layers treat like a
' single station. Add and Remove keep the member list and stamp each station's group flag and
' group ID. Settings and ET inputs are held in fields behind properties. Most setters mark the
' group Modified when no load is in progress, and that status is pushed up to
' Controller.Site.System. Several setters also raise SendSSGParameters. WriteToDB picks the
' database call from the current status, and Clone builds a reflection-based copy.
Namespace CoreFramework
''' <summary>
''' The stations live in the InnerList inherited from CollectionBase, so every member lookup and the
''' flow totals below walk that list. The group's own settings sit in ordinary fields.
''' </summary>
<Serializable()> Public Class SSG
    Inherits System.Collections.CollectionBase
    Implements ControllerEmulation.IStationDeviceIMMS, IACCStationProperties, ICloneable, GenericCommManager.IManualStationStart, GenericCommManager.ISystemDevice, ControllerEmulation.SharedLib.IDataObject

    ''' <summary>
    ''' Backs Name and is what ToString returns, so it stays Nothing until Name is assigned.
    ''' </summary>
    Private mvarName As String

    Private WaterFlow_de As Single

    ''' <summary>
    ''' Returns True only when the station was actually added. The call is refused when the group
    ''' already holds four members or already holds this same station. For example, adding to a
    ''' group of four returns False and leaves the station's flags untouched.
    ''' </summary>
    Public Function Add(ByVal sta As Station) As Boolean
        ' these checks prevent adding a sta twice or adding it to an SSG that already has 4 members
        If Me.InnerList.Count < 4 Then
            If Not Me.InnerList.Contains(sta) Then
                ' The station's membership flag and group ID are stamped before it joins the list.
                ' It takes whatever SSGID holds at that moment, so the group's ID must be set
                ' before stations are added.
                sta.IsSSGMember = True
                sta.SSGID = Me.SSGID
                Me.InnerList.Add(sta)
                ' Database loads call Add too, and this guard stops a load from marking the group
                ' dirty or queuing a parameter send.
                If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                    Me.SendSSGParameters = True
                    Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
                End If
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Detaches a station by clearing its group flag and resetting its group ID to -1. Outside a
    ''' load, it then flags the group for a parameter send and marks it Modified.
    ''' </summary>
    Public Sub Remove(ByVal sta As Station)
        sta.IsSSGMember = False
        sta.SSGID = -1
        ' ArrayList.Remove does nothing when the station is not in the list, but the station's
        ' flags above are still cleared.
        Me.InnerList.Remove(sta)
        If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
            Me.SendSSGParameters = True
            Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
        End If
    End Sub

    Private Const SafeNameLenMax As Integer = 4

    Private mintFlowUnit As ControllerEmulation.FlowUnit_e
    Private mintWaterFlowSetting As ControllerEmulation.WaterFlowSetting_e
    Private mintCycleTime As Integer
    Private mintSoakTime As Integer

    Private mvarController As ACCController

    ''' <summary>
    ''' This default of 2.0 lies inside the 1.0 to 5.0 range that the DecoderPowerFactor setter
    ''' enforces.
    ''' </summary>
    Private mvarDecoderPowerFactor As Single = 2.0
    Private mintFlowAlarmDelay As Integer = 60
    ''' <summary>
    ''' The default of 115 equals the lower bound that the FlowLimitPercentage setter clamps to.
    ''' </summary>
    Private mdecFlowLimitPercentage As Single = 115
    Private msafeName As String = ""
    Private mvarMasterValve2 As Boolean
    Private mvarMasterValve As Boolean
    Private mvarLocalID As Integer

    ''' <summary>
    ''' Holds the group ID that Add copies onto each member and that DeviceID reports.
    ''' </summary>
    Private sSSG_ID As Integer

    Dim mintRuntimeInSeconds As Short
    Dim mintFlowDesignation As IMMSEnums.ACCFlowDesignation_e = IMMSEnums.ACCFlowDesignation_e.IgnoreFlowData

    ''' <summary>
    ''' A new group starts as Original, so its first WriteToDB goes through the AddSSG branch.
    ''' </summary>
    Private mds As ControllerEmulation.SharedLib.DataStatus_e = ControllerEmulation.SharedLib.DataStatus_e.Original

    ''' <summary>
    ''' Each instance gets its own Plant object instead of sharing one.
    ''' </summary>
    Dim p_Plant As New Plant
    Dim p_eZone As ETCalc.ETCalc.eMaturity = ETCalc.ETCalc.eMaturity.ESTABLISHED_PLANT
    ''' <summary>
    ''' Set to the time the object is constructed, unless MaturityStartDate is assigned later.
    ''' </summary>
    Private mdtMaturityStartDate As Date = Now()
    Dim p_eSun As ETCalc.ETCalc.eSunExposure = ETCalc.ETCalc.eSunExposure.SUN_FULL
    Dim p_eSoil As ETCalc.ETCalc.eSoilType = ETCalc.ETCalc.eSoilType.SOIL_SILTCLAY
    Dim p_eSprinkler As ETCalc.ETCalc.eSprinklerType = ETCalc.ETCalc.eSprinklerType.MP_ROTATOR

    ''' <summary>
    ''' These are the ET defaults a new group starts with. Their setters below mark the group
    ''' Modified only outside a load.
    ''' </summary>
    Dim p_dblPrecipRate As Double = 1.6
    Dim p_dblDecodersEfficiency As Double = 0.8
    Dim mfltWaterAppliedMinutes As Single
    Dim p_dblDeficit As Double = 0.1
    Dim p_lngEstimateTime As Integer
    Dim p_intPctETAdjustment As Integer = 80
    Dim p_lngProgramindex As Integer = 0

    #Region " Properties "

    ''' <summary>
    ''' Follows the setter pattern used by most properties here. The value is stored first, and
    ''' DataStatus is set to Modified only when LoadStatusManager.IsLoading is False.
    ''' </summary>
    Public Property ProgramIndex() As Integer
        Get
            Return Me.p_lngProgramindex
        End Get
        Set(ByVal Value As Integer)
            Me.p_lngProgramindex = Value
            ' Skipping the status change during a load keeps values read from the database from
            ' counting as user edits.
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Private mvarETAmount As Double
    Public Property ETAmount() As Double
        Get
            Return Me.mvarETAmount
        End Get
        Set(ByVal Value As Double)
            Me.mvarETAmount = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property Plant() As Plant
        Get
            Return Me.p_Plant
        End Get
        Set(ByVal Value As Plant)
            Me.p_Plant = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property PrecipRate() As Double
        Get
            Return Me.p_dblPrecipRate
        End Get
        Set(ByVal Value As Double)
            Me.p_dblPrecipRate = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property Efficiency() As Double
        Get
            Return Me.p_dblDecodersEfficiency
        End Get
        Set(ByVal Value As Double)
            Me.p_dblDecodersEfficiency = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike most setters, this one never touches DataStatus, so changing it alone does not make
    ''' WriteToDB write anything.
    ''' </summary>
    Property WaterAppliedMinutes() As Single
        Get
            Return Me.mfltWaterAppliedMinutes
        End Get
        Set(ByVal Value As Single)
            Me.mfltWaterAppliedMinutes = Value
        End Set
    End Property
    Public Property Maturity() As ETCalc.ETCalc.eMaturity
        Get
            Return Me.p_eZone
        End Get
        Set(ByVal Value As ETCalc.ETCalc.eMaturity)
            Me.p_eZone = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property
    Public Property Sun() As ETCalc.ETCalc.eSunExposure
        Get
            Return Me.p_eSun
        End Get
        Set(ByVal Value As ETCalc.ETCalc.eSunExposure)
            Me.p_eSun = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property
    ''' <summary>
    ''' Maps the clamped SlopePct onto four bands. For example, 2 gives SLOPE_FLAT, 5 gives
    ''' SLOPE_LOW, 8 gives SLOPE_MEDIUM and 20 gives SLOPE_STEEP. SlopePct is clamped to 0 to 50, so
    ''' every stored value falls into one of the Case ranges.
    ''' </summary>
    Public ReadOnly Property Slope() As ETCalc.ETCalc.eSlope
        Get
            Select Case Me.SlopePct
                Case 0 To 3
                    Return ETCalc.ETCalc.eSlope.SLOPE_FLAT
                Case 4 To 6
                    Return ETCalc.ETCalc.eSlope.SLOPE_LOW
                Case 7 To 12
                    Return ETCalc.ETCalc.eSlope.SLOPE_MEDIUM
                Case 13 To 100
                    Return ETCalc.ETCalc.eSlope.SLOPE_STEEP
            End Select
        End Get
    End Property
    Public Property Soil() As ETCalc.ETCalc.eSoilType
        Get
            Return Me.p_eSoil
        End Get
        Set(ByVal Value As ETCalc.ETCalc.eSoilType)
            Me.p_eSoil = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property
    Public Property SprinklerType() As ETCalc.ETCalc.eSprinklerType
        Get
            Return Me.p_eSprinkler
        End Get
        Set(ByVal Value As ETCalc.ETCalc.eSprinklerType)
            Me.p_eSprinkler = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property
    Public Property Deficit() As Double
        Get
            Return Me.p_dblDeficit
        End Get
        Set(ByVal Value As Double)
            Me.p_dblDeficit = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property EstimateTime() As Integer
        Get
            Return Me.p_lngEstimateTime
        End Get
        Set(ByVal Value As Integer)
            Me.p_lngEstimateTime = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' This setter does not mark the group Modified.
    ''' </summary>
    Public Property MaturityStartDate() As Date
        Get
            Return Me.mdtMaturityStartDate
        End Get
        Set(ByVal Value As Date)
            Me.mdtMaturityStartDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Here DataStatus is set before the value is stored. Both steps always run, so the resulting
    ''' state is the same as in the other setters.
    ''' </summary>
    Public Property PctETAdjustment() As Integer
        Get
            Return Me.p_intPctETAdjustment
        End Get
        Set(ByVal Value As Integer)
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
            Me.p_intPctETAdjustment = Value
        End Set
    End Property

    ''' <summary>
    ''' This single instance is shared by all SSG objects. The setters in this class read
    ''' LoadStatusManager.IsLoading through the type itself, not through this property.
    ''' </summary>
    Private Shared mvarMainDBStatus As ControllerEmulation.SharedLib.LoadStatusManager = New ControllerEmulation.SharedLib.LoadStatusManager()
    Public Shared Property MainDBStatus() As ControllerEmulation.SharedLib.LoadStatusManager
        Get
            Return SSG.mvarMainDBStatus
        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.LoadStatusManager)
            SSG.mvarMainDBStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the raw Name, which is Nothing until Name has been set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.mvarName
    End Function

    ''' <summary>
    ''' DataStatus and SetDataStatus reach through this to Controller.Site.System. RowNumber,
    ''' GetFlowUnits and WaterFlow_GPM also depend on it being assigned.
    ''' </summary>
    Public Property Controller() As ACCController
        Get
            Return mvarController

        End Get
        Set(ByVal Value As ACCController)
            mvarController = Value
        End Set
    End Property

    ' Gets the station in this collection with the given STA ID
    Public Function GetStationMemberByStaID(ByVal staID As Integer) As Station
        ' Does a linear scan and returns the first member whose StationID matches, or Nothing when
        ' none does. Every item in the list must be a Station for the loop's cast to succeed.
        For Each stat As Station In Me
            If stat.StationID = staID Then
                Return stat
            End If
        Next
        Return Nothing
    End Function

    ' This function gets the locally applied ID as a character string
    Public Function GetFormattedLocalID() As String
        ' Pads to two digits below 100 and to three digits from 100 up. For example, 7 gives "07"
        ' and 123 gives "123".
        If mvarLocalID < 100 Then
            Return Format(mvarLocalID, "00")
        Else
            Return Format(mvarLocalID, "000")
        End If
    End Function

    ''' <summary>
    ''' Reads and writes the group's own unit field and never marks the group Modified.
    ''' GetFlowUnits, by contrast, reports the unit of the controller's site system.
    ''' </summary>
    Public Property WaterFlowUnit() As ControllerEmulation.FlowUnit_e Implements ControllerEmulation.IStationDeviceIMMS.WaterFlowUnit
        Get
            Return Me.mintFlowUnit
        End Get
        Set(ByVal Value As ControllerEmulation.FlowUnit_e)
            Me.mintFlowUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Browsable(False) hides this from property grids. Unlike Add, the setter replaces a slot
    ''' directly. It does not stamp the group flag or ID on the new station, and it does not apply
    ''' the four-member limit.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Default Public Overloads Property Item(ByVal index As Integer) As Station
        Get
            Return CType(Me.InnerList.Item(index), Station)
        End Get
        Set(ByVal Value As Station)
            Me.InnerList.Item(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 instead of throwing when Controller is Nothing or when the controller's ID cannot
    ''' be converted to Short.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ControllerID() As Short
        Get
            Try
                Return CType(Me.Controller.ControllerID, Short)
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The getter is computed from the members on every read. For example, members flowing 3, 4.5
    ''' and 2.5 give 10, and an empty group gives 0. The setter only marks the group Modified
    ''' outside a load.
    ''' </summary>
    Public Shadows Property WaterFlow() As Single Implements ControllerEmulation.IStationDeviceIMMS.WaterFlow
        Get
            Dim sngWaterFlow As Single
            ' the SSG water flow is now the sum of the flows of all its members.
            If Me.InnerList.Count = 0 Then
                Return 0
            Else
                For Each STA As Station In Me.InnerList
                    sngWaterFlow = sngWaterFlow + STA.WaterFlow
                Next
                Return sngWaterFlow
            End If
        End Get
        Set(ByVal Value As Single)
            WaterFlow_de = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' A parameterless constructor is needed because Clone creates the copy through
    ''' Activator.CreateInstance.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' New groups default to automatic cycle-and-soak mode.
    ''' </summary>
    Dim mintCycleSoakMode As ControllerEmulation.SharedLib.CycleSoakMode = ControllerEmulation.SharedLib.CycleSoakMode.Auto
    Public Property CycleSoadMode() As ControllerEmulation.SharedLib.CycleSoakMode Implements ControllerEmulation.IStationDeviceIMMS.CycleSoadMode
        Get
            Return CType(Me.mintCycleSoakMode, ControllerEmulation.SharedLib.CycleSoakMode)
        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.CycleSoakMode)
            Me.mintCycleSoakMode = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Private mintSlopePct As Integer = 0
    ''' <summary>
    ''' Clamps the value to the range 0 to 50 before storing it. For example, -5 is stored as 0 and
    ''' 80 is stored as 50, so Slope always finds a matching band.
    ''' </summary>
    Public Property SlopePct() As Integer
        Get
            Return Me.mintSlopePct
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                Value = 0
            End If
            If Value > 50 Then
                Value = 50
            End If
            Me.mintSlopePct = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reports the site system's flow unit. When Controller is Nothing, or when any exception is
    ''' swallowed, the function falls through and returns the enum's default value.
    ''' </summary>
    Public Function GetFlowUnits() As ControllerEmulation.FlowUnit_e Implements GenericCommManager.ISystemDevice.GetFlowUnits
        Try
            If Not Me.Controller Is Nothing Then
                Return Me.Controller.Site.System.WaterFlowUnit
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Read-only, so Clone never copies it. It returns 0 when Controller is Nothing, when the
    ''' system's unit is none of the three listed, or when an exception is swallowed.
    ''' </summary>
    Public ReadOnly Property WaterFlow_GPM() As Single Implements ControllerEmulation.IStationDeviceIMMS.WaterFlow_GPM
        Get
            Try
                If Not Me.Controller Is Nothing Then
                    Select Case Me.Controller.Site.System.WaterFlowUnit
                        ' In GPM mode each member's own WaterFlow_GPM is summed, instead of
                        ' converting the group total.
                        Case ControllerEmulation.FlowUnit_e.GPM
                            Dim sngWaterFlow As Single
                            For Each STA As Station In Me
                                sngWaterFlow = sngWaterFlow + STA.WaterFlow_GPM
                            Next
                            Return sngWaterFlow
                        Case ControllerEmulation.FlowUnit_e.LPM
                            ' The other two units multiply the summed member WaterFlow by a fixed
                            ' factor. For example, an LPM total of 10 gives about 2.642.
                            Return (Me.WaterFlow * 0.2642007926023778)
                        Case ControllerEmulation.FlowUnit_e.CubicMeters
                            Return (Me.WaterFlow * 4.40286753930247)
                    End Select
                End If
            Catch ex As Exception
            End Try
        End Get
    End Property

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB
    End Function

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB
    End Function

    ''' <summary>
    ''' Returns True whenever the chosen branch completes without an exception, including statuses
    ''' that write nothing. It returns False when any database call or cast throws.
    ''' </summary>
    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Try
            ' Original is written with AddSSG and Modified with ModifySSG. Deleted first deletes
            ' and detaches each member, then deletes the group. Any other status writes nothing,
            ' and an error returns False.
            Select Case Me.mds
                Case ControllerEmulation.SharedLib.DataStatus_e.Original
                    ' The connection is cast to SqlConnection for AddSSG only, so an Original
                    ' group needs a SqlConnection or this cast throws and the method returns
                    ' False.
                    IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddSSG(CType(Conn, System.Data.SqlClient.SqlConnection), CType(Me, SSG), False)
                Case ControllerEmulation.SharedLib.DataStatus_e.Deleted
                    Dim sta As StationACC
                    ' The loop runs over a copy of the list because Remove changes InnerList, and
                    ' changing an ArrayList while enumerating it throws. Each member must also be
                    ' a StationACC for the loop variable's cast to succeed.
                    For Each sta In New ArrayList(Me.InnerList)
                        IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteSSGMember(Conn, sta)
                        ' The database row is deleted first, then the station's link to the group
                        ' is cleared, and only then is the station taken out of the list.
                        sta.SSGID = -1
                        Me.Remove(sta)
                    Next
                    IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteSSG(Conn, CType(Me, SSG))

                Case ControllerEmulation.SharedLib.DataStatus_e.Modified
                    IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifySSG(Conn, CType(Me, SSG))
            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Cycle and soak times are sent to the controller as group parameters, so changing either one
    ''' also raises the send flag.
    ''' </summary>
    Public Property CycleTime() As Integer Implements ControllerEmulation.IStationDeviceIMMS.CycleTime
        Get
            Return Me.mintCycleTime
        End Get
        Set(ByVal Value As Integer)
            Me.mintCycleTime = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
                ' The field is written directly instead of through SendSSGParameters, since
                ' DataStatus has just been set to Modified one line earlier.
                Me.msendSSGParameters = True
            End If
        End Set
    End Property

    Public Property SoakTime() As Integer Implements ControllerEmulation.IStationDeviceIMMS.SoakTime
        Get
            Return Me.mintSoakTime
        End Get
        Set(ByVal Value As Integer)
            Me.mintSoakTime = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
                Me.msendSSGParameters = True
            End If
        End Set
    End Property
    Public Property StationID() As Integer Implements ControllerEmulation.IStationDeviceIMMS.StationID
        Get
            StationID = -1
        End Get
        Set(ByVal Value As Integer)
            mStsID = Value
        End Set
    End Property
    Private mStsID As Integer = -1


    Public Property Name() As String Implements ControllerEmulation.IStationDeviceIMMS.Name
        Get
            Return Me.mvarName
        End Get
        Set(ByVal Value As String)
            Me.mvarName = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
                Me.msendSSGParameters = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' The getter builds the name from LocalID every time. For example, LocalID 3 gives "STA GRP
    ''' 03". A value assigned to the setter is stored in msafeName, which the getter does not read.
    ''' </summary>
    Public Property SafeName() As String Implements ControllerEmulation.IStationDeviceIMMS.SafeName
        Get
            Return "STA GRP " & Format(Me.LocalID, "00")
        End Get
        Set(ByVal Value As String)
            Me.msafeName = Value
        End Set
    End Property

    Protected msendSSGParameters As Boolean = True
    ''' <summary>
    ''' Setting this marks the group Modified outside a load. Add, Remove and the controller-facing
    ''' setters raise it so the group's parameters get sent.
    ''' </summary>
    Public Property SendSSGParameters() As Boolean
        Get
            Return Me.msendSSGParameters
        End Get
        Set(ByVal Value As Boolean)
            Me.msendSSGParameters = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property
    Public ReadOnly Property TypeName() As String Implements ControllerEmulation.IStationDeviceIMMS.TypeName
        Get
            Return "SSG"
        End Get
    End Property
    ''' <summary>
    ''' Add copies this ID onto stations only when they are added, so changing it later does not
    ''' update members already in the list.
    ''' </summary>
    Public Property SSGID() As Integer Implements ControllerEmulation.IStationDeviceIMMS.SSGID
        Get
            Return sSSG_ID
        End Get
        Set(ByVal Value As Integer)
            sSSG_ID = Value
        End Set
    End Property
    ''' <summary>
    ''' Places groups after all of the controller's stations. For example, 48 stations and LocalID 2
    ''' give row 50. It returns 0 when Controller is Nothing.
    ''' </summary>
    Public ReadOnly Property RowNumber() As Integer Implements ControllerEmulation.IStationDeviceIMMS.RowNumber
        Get
            If Not Me.Controller Is Nothing Then
                Return Me.Controller.StationList.Count + Me.LocalID
            End If
        End Get
    End Property

    ''' <summary>
    ''' Clamps the value to the range 1.0 to 5.0. For example, 0.5 is stored as 1.0 and 7 is stored
    ''' as 5.0.
    ''' </summary>
    Public Property DecoderPowerFactor() As Single Implements IACCStationProperties.DecoderPowerFactor
        Get
            Return mvarDecoderPowerFactor
        End Get
        Set(ByVal Value As Single)
            If Value < 1.0 Then
                Value = 1.0
            End If
            If Value > 5.0 Then
                Value = 5.0
            End If
            mvarDecoderPowerFactor = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property FlowAlarmDelay() As Integer Implements IACCStationProperties.FlowAlarmDelay
        Get
            Return mintFlowAlarmDelay
        End Get
        Set(ByVal Value As Integer)
            mintFlowAlarmDelay = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Public ReadOnly Property FullName() As String
        Get
            Return "(" & Format(Me.LocalID, "000") & ") " & Me.Name
        End Get
    End Property

    ''' <summary>
    ''' Clamps the value to the range 115 to 300 and stores it as a Single, and the getter converts
    ''' it back to Integer. For example, 90 is stored as 115.
    ''' </summary>
    Public Property FlowLimitPercentage() As Integer Implements IACCStationProperties.FlowLimitPercentage
        Get
            Return CType(Me.mdecFlowLimitPercentage, Integer)
        End Get
        Set(ByVal Value As Integer)
            If Value < 115 Then
                Value = 115
            End If
            If Value > 300 Then
                Value = 300
            End If
            Me.mdecFlowLimitPercentage = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property MasterValve2() As Boolean Implements IACCStationProperties.MasterValve2
        Get
            Return Me.mvarMasterValve2
        End Get
        Set(ByVal Value As Boolean)
            Me.mvarMasterValve2 = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
                Me.msendSSGParameters = True
            End If
        End Set
    End Property

    Public Property MasterValve() As Boolean Implements ControllerEmulation.IStationDeviceIMMS.MasterValve
        Get
            Return Me.mvarMasterValve
        End Get
        Set(ByVal Value As Boolean)
            Me.mvarMasterValve = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
                Me.msendSSGParameters = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changing the local ID does not mark the group Modified, even though SafeName, FullName,
    ''' NumberAndName and RowNumber are all derived from it.
    ''' </summary>
    Public Property LocalID() As Short Implements ControllerEmulation.IStationDeviceIMMS.LocalID
        Get
            Return CType(Me.mvarLocalID, Short)
        End Get
        Set(ByVal Value As Short)
            Me.mvarLocalID = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns CycleTime multiplied by 60. For example, 5 gives 300. SoakTimeSeconds below applies
    ''' the same multiplication to SoakTime.
    ''' </summary>
    Public ReadOnly Property CycleTimeSeconds() As Integer Implements ControllerEmulation.IStationDeviceIMMS.CycleTimeSeconds
        Get
            Return Me.CycleTime * 60
        End Get
    End Property

    Public ReadOnly Property SoakTimeSeconds() As Integer Implements ControllerEmulation.IStationDeviceIMMS.SoakTimeSeconds
        Get
            Return Me.SoakTime * 60
        End Get
    End Property

    Public Property WaterFlowSetting() As ControllerEmulation.WaterFlowSetting_e Implements ControllerEmulation.IStationDeviceIMMS.WaterFlowSetting
        Get
            Return Me.mintWaterFlowSetting
        End Get
        Set(ByVal Value As ControllerEmulation.WaterFlowSetting_e)
            Me.mintWaterFlowSetting = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    Public Property RuntimeInSeconds() As Short Implements GenericCommManager.IManualStationStart.RuntimeInSeconds
        Get
            Return Me.mintRuntimeInSeconds
        End Get
        Set(ByVal Value As Short)
            Me.mintRuntimeInSeconds = Value
        End Set
    End Property

    ''' <summary>
    ''' Devices are identified by the group ID, and DeviceType reports SSGROUP so callers can tell
    ''' groups apart from stations.
    ''' </summary>
    Public ReadOnly Property DeviceID() As Integer Implements GenericCommManager.ISystemDevice.DeviceID
        Get
            Return Me.SSGID
        End Get
    End Property

    Public ReadOnly Property DeviceType() As GenericCommManager.DeviceType_e Implements GenericCommManager.ISystemDevice.DeviceType
        Get
            Return GenericCommManager.DeviceType_e.SSGROUP
        End Get
    End Property

    ''' <summary>
    ''' Uses the same two-or-three-digit rule as GetFormattedLocalID. For example, LocalID 7 gives
    ''' "(07) Front" and 150 gives "(150) Front". FullName above always pads to three digits, so 7
    ''' gives "(007) Front".
    ''' </summary>
    Public ReadOnly Property NumberAndName() As String Implements ControllerEmulation.IStationDeviceIMMS.NumberAndName
        Get
            Return "(" & IIf(Me.LocalID < 100, Format(Me.LocalID, "00"), Me.LocalID) & ") " & Me.Name
        End Get
    End Property

    Public Property FlowDesignation() As IMMSEnums.ACCFlowDesignation_e Implements IACCStationProperties.FlowDesignation
        Get
            Return Me.mintFlowDesignation
        End Get
        Set(ByVal Value As IMMSEnums.ACCFlowDesignation_e)
            Me.mintFlowDesignation = Value
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the guarded way to change status. Compare SetDataStatus, which skips the validity
    ''' check.
    ''' </summary>
    Public Property DataStatus() As ControllerEmulation.SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get
            Return Me.mds
        End Get
        Set(ByVal Value As ControllerEmulation.SharedLib.DataStatus_e)
            ' IMMSTools.IsNewstatusValid decides whether the move from the current status to the
            ' new one is allowed. A rejected value is silently ignored.
            If IMMSTools.IsNewstatusValid(Me.mds, Value) Then
                Me.mds = Value
                If Me.mds = ControllerEmulation.SharedLib.DataStatus_e.Modified Then
                    ' Moving to Modified requires Controller to be set, because the change is
                    ' pushed up so the whole system knows it has unsaved edits.
                    Me.Controller.Site.System.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigns any different status without the validity check. The field is written before the
    ''' Controller chain is touched, so the new status stays in place even when a missing Controller
    ''' raises an exception, which is then swallowed.
    ''' </summary>
    Public Sub SetDataStatus(ByVal ds As ControllerEmulation.SharedLib.DataStatus_e)
        Try
            If Me.mds <> ds Then
                Me.mds = ds
                Me.Controller.Site.System.DataStatus = ControllerEmulation.SharedLib.DataStatus_e.Modified
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The copy's member list shares the same Station objects as the original. Public fields and
    ''' writable public properties other than Item are copied or cloned one by one. Per-member
    ''' failures go to the exception handler and the loop continues. A failure outside those inner
    ''' handlers makes the function fall through and return Nothing.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' -------------------------------------------------------------------------------------------- '
        ' Uses reflection to implement a deep copy of the public data fields and properties.
        '   Works for these when they are objects, enumerations or collections/lists.
        ' -------------------------------------------------------------------------------------------- '
        Try
            Dim thisType As Type
            Dim fields() As Reflection.FieldInfo

            Dim thisObj As Object
            Dim i As Integer
            Dim enumObj As Object

            ' Create a new instance of our object
            thisObj = System.Activator.CreateInstance(Me.GetType)

            ' The member list is not public, so its stations are copied by reference here
            For Each member As Object In Me.InnerList
                ' Copies the member list directly into the new object's InnerList, so the
                ' four-member check and the flag stamping done by Add are skipped.
                CType(thisObj, SSG).InnerList.Add(member)
            Next

            ' Get all our metadata (Fields)
            i = 0
            ' Both the copy and the original come from Me.GetType, so their field arrays line up
            ' and index i refers to the same field in each. GetFields returns only public fields,
            ' and this class declares none of its own.
            fields = thisObj.GetType.GetFields()

            ' Loop through all our public fields and make a copy of each
            For Each fi As Reflection.FieldInfo In Me.GetType.GetFields
                ' is our field cloneable? (like IDataObject)
                thisType = fi.FieldType.GetInterface("ICloneable", True)
                ' When the field's type is cloneable, the copy receives a clone. Otherwise the
                ' copy receives the same reference as the original.
                If Not thisType Is Nothing Then
                    ' get the object to clone
                    Dim fld As ICloneable = CType(fi.GetValue(Me), ICloneable)

                    ' assign the field the cloned object
                    Try
                        ' A failed field assignment is reported to the handler and does not stop
                        ' the remaining fields from being copied.
                        fields(i).SetValue(thisObj, fld.Clone)
                    Catch exp As Exception
                        Dim myExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        myExceptionHandler.HandleException(exp, True)
                    End Try
                Else ' not clonable, just copy reference
                    Try
                        fields(i).SetValue(thisObj, fi.GetValue(Me))
                    Catch exp As Exception
                        Dim myExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        myExceptionHandler.HandleException(exp, True)
                    End Try
                End If

                ' is our field a collection?
                thisType = fi.FieldType.GetInterface("IEnumerable", True)
                ' For collection fields, items are replaced position by position with their
                ' clones. This only works for positions the copy's list already holds.
                If Not thisType Is Nothing Then
                    ' Loop through each object in our collection (List)
                    Dim enumerable As IEnumerable = CType(fi.GetValue(Me), IEnumerable)

                    ' get the type associated with our new collection
                    Dim LType As Type = fields(i).FieldType.GetInterface("IList", True)
                    Dim DType As Type = fields(i).FieldType.GetInterface("IDictionary", True)
                    Dim x As Integer = 0
                    If Not LType Is Nothing Then
                        Dim list As IList = CType(fields(i).GetValue(thisObj), IList)
                        For Each enumObj In enumerable
                            ' see if our enumerable items is clonable
                            thisType = enumObj.GetType.GetInterface("ICloneable", True)
                            If Not thisType Is Nothing Then
                                Dim enumItem As ICloneable = CType(enumObj, ICloneable)

                                ' add to our new list
                                list(x) = enumItem.Clone
                            End If
                            x += 1
                        Next
                    ElseIf Not DType Is Nothing Then
                        Dim dictionary As IDictionary = CType(fields(i).GetValue(thisObj), IDictionary)
                        x = 0

                        ' For dictionaries, each cloneable value is written back under its
                        ' original key. The counter x is advanced but not used in this branch.
                        For Each de As DictionaryEntry In enumerable
                            thisType = de.Value.GetType.GetInterface("ICloneable", True)
                            If Not thisType Is Nothing Then
                                Dim enumItem As ICloneable = CType(de.Value, ICloneable)

                                dictionary(de.Key) = enumItem.Clone
                            End If

                            x += 1
                        Next
                    End If
                End If

                ' The index advances for every field, so it stays in step with the fields array
                ' read from the copy.
                i += 1
            Next

            ' do the same for properties
            Try
                ' Get all our properties on the new object
                Dim props() As Reflection.PropertyInfo = thisObj.GetType.GetProperties()

                ' As with fields, both property arrays come from the same type, so props(i) lines
                ' up with the property being read.
                i = 0

                ' Loop through all our properties and make a copy of each
                For Each fi As Reflection.PropertyInfo In Me.GetType.GetProperties
                    ' don't clone no-named ones...i.e., items(x) default property
                    If fi.Name <> "Item" Then

                        ' is our property cloneable? (like IDataObject)
                        thisType = fi.PropertyType.GetInterface("ICloneable", True)
                        ' Assigning through the property runs its setter, so outside a load
                        ' copying a property such as Name can mark the copy Modified and raise its
                        ' send flag. The order of these assignments follows GetProperties, which
                        ' .NET does not guarantee.
                        If Not thisType Is Nothing Then
                            ' get the object to clone
                            Dim fld As ICloneable = CType(fi.GetValue(Me, Nothing), ICloneable)

                            ' assign the property the cloned object
                            ' make sure we can write to the property (e.g., controller.log collection is readonly
                            If fi.CanWrite Then
                                Try
                                    ' Read-only properties such as WaterFlow_GPM, Slope and
                                    ' FullName are skipped here, because their values are
                                    ' recomputed from the copied state.
                                    props(i).SetValue(thisObj, fld.Clone, Nothing)
                                Catch exp As Exception
                                    Dim myExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    myExceptionHandler.HandleException(exp, True)
                                End Try
                            End If
                        Else ' not clonable, just copy reference
                            ' Properties that are not cloneable, such as Controller and Plant, are
                            ' copied by reference, so the copy shares the same objects as the
                            ' original.
                            If fi.CanWrite Then
                                Try
                                    props(i).SetValue(thisObj, fi.GetValue(Me, Nothing), Nothing)
                                Catch exp As Exception
                                    Dim myExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    myExceptionHandler.HandleException(exp, True)
                                End Try
                            End If
                        End If

                        ' is our property a collection?
                        thisType = fi.PropertyType.GetInterface("IEnumerable", True)
                        If Not thisType Is Nothing Then
                            ' Loop through each object in our collection (List)
                            Dim enumerable As IEnumerable = CType(fi.GetValue(Me, Nothing), IEnumerable)

                            ' get the type associated with our new collection
                            Dim LType As Type = props(i).PropertyType.GetInterface("IList", True)
                            Dim DType As Type = props(i).PropertyType.GetInterface("IDictionary", True)
                            Dim x As Integer = 0
                            If Not LType Is Nothing Then
                                Dim list As IList = CType(props(i).GetValue(thisObj, Nothing), IList)
                                For Each enumObj In enumerable
                                    ' see if our enumerable items is clonable
                                    thisType = enumObj.GetType.GetInterface("ICloneable", True)
                                    If Not thisType Is Nothing Then
                                        Dim enumItem As ICloneable = CType(enumObj, ICloneable)

                                        ' add to our new list
                                        list(x) = enumItem.Clone
                                    End If
                                    x += 1
                                Next
                            ElseIf Not DType Is Nothing Then
                                Dim dictionary As IDictionary = CType(props(i).GetValue(thisObj, Nothing), IDictionary)
                                x = 0

                                For Each de As DictionaryEntry In enumerable
                                    thisType = de.Value.GetType.GetInterface("ICloneable", True)
                                    If Not thisType Is Nothing Then
                                        Dim enumItem As ICloneable = CType(de.Value, ICloneable)

                                        dictionary(de.Key) = enumItem.Clone
                                    End If

                                    x += 1
                                Next
                            End If
                        End If
                    End If

                    ' The index is advanced outside the Item check, so skipping the default
                    ' property does not shift props(i) out of line.
                    i += 1
                Next

            Catch exp As Exception
                Dim myExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                myExceptionHandler.HandleException(exp, True)
            End Try

            ' return our new object with the references
            Return thisObj

        Catch exp As Exception
            ' Reaching this handler means the function ends without a Return, so the caller
            ' receives Nothing instead of a copy.
            Dim myExceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
            myExceptionHandler.HandleException(exp, True)
        End Try
    End Function


#End Region

End Class
End Namespace
