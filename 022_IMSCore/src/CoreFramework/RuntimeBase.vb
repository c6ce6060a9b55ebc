' Represents a single runtime: a duration that a program assigns to one station device, either a
' Station or an SSG, and it also answers to IProgram by passing program questions on to its parent
' Program. Duration is scaled by the program's season adjust through GetRuntimeScaleFactor. For a
' BProgram it is multiplied by 60, so those durations are held in minutes. NumberOfCycles and
' GenerateCycles then split that time into linked CycleInfo entries, each sized by the device's
' cycle time. Changes to Duration or DataStatus push a Modified status up to the program and to
' the owning site's system, and WriteToDB later chooses the database call from the current
' DataStatus and the device type. The shared LoadStatusManager and the IsInitializing flag let
' loading code set values without those side effects.
Imports ControllerEmulation
Imports GenericCommManager.mdlDeclarations

Namespace CoreFramework
<Serializable()> Public Class RuntimeBase
    Implements IProgram, IRuntime, IComparable, ISystemDevice, SharedLib.IDataObject, ICloneable


    ''' <summary>
    ''' Copied from the program at construction; Duration's validation passes this value minus one
    ''' to the controller as a zero-based program slot.
    ''' </summary>
    Private nProgramIndex As Int32
    Private nID As Int32
    Private dDuration As Double
    Private myProg As IProgram
    ''' <summary>
    ''' Cached program ID so ProgramID can still answer when no Program object is attached.
    ''' </summary>
    Private myProgramID As Int32
    Private mModified As Boolean
    ''' <summary>
    ''' Starts True; every Duration assignment sets it to False, including assignments made while
    ''' loading.
    ''' </summary>
    Private bApplyScale As Boolean = True
    ''' <summary>
    ''' Cycles built by GenerateCycles; GenerateCycles clears this list and refills it on each call.
    ''' </summary>
    Private mCycles As CycleInfos = New CycleInfos()
    ''' <summary>
    ''' New runtimes start as Add, so the first WriteToDB call inserts them rather than modifying
    ''' them.
    ''' </summary>
    Private MDataStatus As SharedLib.DataStatus_e = ControllerEmulation.SharedLib.DataStatus_e.Add
    Private mStaDev As IStationDevice
    ''' <summary>
    ''' One instance shared by all runtimes and exposed through MainDBStatus.
    ''' </summary>
    Private Shared staticLoadStatus As SharedLib.LoadStatusManager = New SharedLib.LoadStatusManager
    'added Ver 8.0
    Private myGraphicObject As BrivanixGraphicObject

    Public Property GraphicObject() As EmuRectangleGraphic Implements IProgram.GraphicObject
        Get
            Return myGraphicObject
        End Get
        Set(ByVal Value As EmuRectangleGraphic)
            Me.myGraphicObject = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the graphic's own position, or a PointF at (0,0) when no graphic object is attached.
    ''' </summary>
    Public Function GetPosition() As System.Drawing.PointF Implements IProgram.GetPosition

        If Not myGraphicObject Is Nothing Then
            Return Me.myGraphicObject.GetPosition()
        Else
            Return New Drawing.PointF

        End If
    End Function
    'New property until consensus on DeviceType for RunTime Ver 8.0
    Private mIsInitializing As Boolean = False

    ''' <summary>
    ''' While True, a Duration assignment still stores the value and clears ApplyScale but returns
    ''' before marking this runtime or its program Modified.
    ''' </summary>
    Public Property IsInitializing() As Boolean
        Get
            Return mIsInitializing
        End Get
        Set(ByVal Value As Boolean)
            Me.mIsInitializing = Value
        End Set
    End Property
    '*********************
    Public Shared Property MainDBStatus() As SharedLib.LoadStatusManager
        Get
            Return staticLoadStatus
        End Get
        Set(ByVal Value As SharedLib.LoadStatusManager)
            staticLoadStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Neighbours are looked up by CycleIndex minus one and plus one, so each cycle's CycleIndex
    ''' must equal its position in Cycles; any exception raised in the loop is discarded.
    ''' </summary>
    Private Sub LinkCyclesTogether()
        Try
            Dim myCycle As CycleInfo
            For Each myCycle In Me.Cycles
                myCycle.PriorCycle = Cycles.Item(myCycle.CycleIndex - 1)
                myCycle.NextCycle = Cycles.Item(myCycle.CycleIndex + 1)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The cycle count comes from NumberOfCycles, which derives seconds from Duration, the scale
    ''' factor and the program type, while the cycle lengths come from this argument. The last cycle
    ''' holds the right remainder only when the caller passes the same scaled seconds.
    ''' </summary>
    Public Sub GenerateCycles(ByVal duration_Seconds As Integer)
        Try
            Dim myCycle As CycleInfo
            Dim runtimeDuration As Double
            Dim numberOfCycles As Integer = Me.NumberOfCycles
            Dim i As Integer

            ' Starts as the whole requested duration; the loop below overwrites it for each cycle
            ' it builds.
            runtimeDuration = duration_Seconds

            'fix for runtime durations of only 1 min (i.e. all single mode runs)
            Me.mCycles.Clear()


            ' Every return path of NumberOfCycles gives at least 1, so in practice this branch is
            ' taken.
            If numberOfCycles > 0 Then
                If numberOfCycles > 1 Then

                    For i = 0 To numberOfCycles - 1
                        myCycle = New CycleInfo(Me)
                        myCycle.CycleIndex = i

                        ' Example: 600 seconds with a 240-second cycle time gives 3 cycles; cycles
                        ' 0 and 1 get 240, and the last gets 600 mod 240 = 120. With 720 seconds
                        ' the remainder is 0, so the last cycle gets a full 240.
                        If i = numberOfCycles - 1 Then ' gently reduce the runtime ONLY IF the duration goes beyond the end
                            If myCycle.ParentRuntime.StationDevice.CycleTimeSeconds > 0 Then
                                If duration_Seconds Mod myCycle.ParentRuntime.StationDevice.CycleTimeSeconds <> 0 Then
                                    runtimeDuration = duration_Seconds Mod myCycle.ParentRuntime.StationDevice.CycleTimeSeconds
                                Else
                                    runtimeDuration = myCycle.ParentRuntime.StationDevice.CycleTimeSeconds
                                End If
                            Else
                                runtimeDuration = runtimeDuration
                            End If
                        Else  ' just use this stations cycletime to write the duration
                            ' Every cycle before the last runs exactly one device cycle time.
                            runtimeDuration = myCycle.ParentRuntime.StationDevice.CycleTimeSeconds
                        End If

                        ' Each cycle starts Fresh at start time 0; the scheduling fields are
                        ' filled in later, outside this method.
                        myCycle.SIM_Duration_Seconds = runtimeDuration
                        myCycle.SIM_NextOKStartTime_SAM = -1  ' need a check to see if we should start, to show an error if we shouldn't 
                        myCycle.SIM_StartTime_SAM = 0
                        myCycle.SIM_Status = ControllerEmulation.SIMStatus_e.Fresh
                        mCycles.Add(myCycle)
                    Next
                    ' Linking runs after every cycle has been added, so both neighbours of each
                    ' cycle already exist in the list.
                    Me.LinkCyclesTogether()
                Else  ' single cycle
                    myCycle = New CycleInfo(Me)
                    ' A zero or negative duration adds no cycle and leaves Cycles empty.
                    If runtimeDuration > 0 Then
                        myCycle.CycleIndex = 0
                        myCycle.SIM_Duration_Seconds = runtimeDuration
                        myCycle.SIM_NextOKStartTime_SAM = -1  ' need a check to see if we should start, to show an error if we shouldn't 
                        myCycle.SIM_StartTime_SAM = 0
                        myCycle.SIM_Status = ControllerEmulation.SIMStatus_e.Fresh
                        ' A lone cycle has no neighbours, so its links are set to Nothing
                        ' explicitly instead of going through LinkCyclesTogether.
                        myCycle.PriorCycle = Nothing
                        myCycle.NextCycle = Nothing
                        mCycles.Add(myCycle)
                    End If
                End If
            Else
                myCycle = New CycleInfo(Me)
                If runtimeDuration > 0 Then
                    myCycle.CycleIndex = 0
                    myCycle.SIM_Duration_Seconds = runtimeDuration
                    myCycle.SIM_NextOKStartTime_SAM = -1  ' need a check to see if we should start, to show an error if we shouldn't 
                    myCycle.SIM_StartTime_SAM = 0
                    myCycle.SIM_Status = ControllerEmulation.SIMStatus_e.Fresh
                    myCycle.PriorCycle = Nothing
                    myCycle.NextCycle = Nothing
                    mCycles.Add(myCycle)
                End If
            End If

        Catch ex As Exception
            ' Failures go to the toolkit handler instead of reaching the caller; any cycles added
            ' before the failure stay in the list.
            Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
            handler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Friend access lets other code in this assembly read or replace the list directly.
    ''' </summary>
    Friend Property Cycles() As CycleInfos
        Get
            Return mCycles
        End Get
        Set(ByVal Value As CycleInfos)
            mCycles = Value
        End Set
    End Property
    '*********************  TIME LOOPS SSG CYCLE STUFF **********************
    Public ReadOnly Property NumberOfCycles() As Integer
        Get
            ' With no station device, or with no usable cycle time, the whole runtime counts as
            ' one cycle.
            If Not StationDevice Is Nothing Then
                ' The scaled Double is converted to Integer, so a fractional result is rounded to
                ' a whole number of seconds; BProgram durations are then turned from minutes into
                ' seconds.
                Dim duration_Seconds As Integer = GetRuntimeScaleFactor() * Duration
                If TypeOf (Program) Is BProgram Then
                    duration_Seconds = duration_Seconds * 60
                End If


                If StationDevice.CycleTimeSeconds > 0 Then
                    If duration_Seconds > StationDevice.CycleTimeSeconds Then
                        ' start with the amount of full cycles, always at least one
                        If StationDevice.SoakTimeSeconds > 0 Then
                            Dim remainder As Integer
                            Dim nExtraCycles As Integer
                            remainder = duration_Seconds Mod StationDevice.CycleTimeSeconds
                            ' The remainder is always smaller than the cycle time, so this ceiling
                            ' adds either 0 or 1. Example: 600 seconds with a 240-second cycle
                            ' time gives 600 \ 240 = 2 full cycles plus Ceiling(120/240) = 1,
                            ' which makes 3 cycles.
                            nExtraCycles = Math.Ceiling(remainder / StationDevice.CycleTimeSeconds)
                            Return (duration_Seconds \ StationDevice.CycleTimeSeconds) + nExtraCycles
                        Else
                            ' Without any soak time the whole duration runs as a single cycle,
                            ' even when it is longer than the cycle time.
                            Return 1
                        End If
                    Else
                        Return 1

                    End If
                Else
                    Return 1
                End If
            Else
                Return 1
            End If
        End Get

    End Property
    '**************************************************************************

    Public Property ProgramIndex() As Int32 Implements IProgram.ProgramIndex
        Get
            Return Me.nProgramIndex
        End Get
        Set(ByVal Value As Int32)
            Me.nProgramIndex = Value
        End Set
    End Property


    Public Property Modified() As Boolean
        Get
            Return mModified
        End Get
        Set(ByVal Value As Boolean)
            mModified = Value
        End Set
    End Property

    Public Property ApplyScale() As Boolean
        Get
            Return Me.bApplyScale
        End Get
        Set(ByVal value As Boolean)
            Me.bApplyScale = value
        End Set
    End Property

    Public Property Duration() As Double Implements IRuntime.Duration
        Get
            Return Me.dDuration
        End Get
        Set(ByVal Value As Double)

            ' While the database is loading, the raw value is stored and no controller validation
            ' takes place.
            If SharedLib.LoadStatusManager.IsLoading = True Then
                dDuration = Value
            ElseIf Not Me.Program Is Nothing Then
                Try
                    If Value > 0 Then
                        Dim newDur As Integer
                        ' Positive values are checked against the parent controller's limits for
                        ' this program slot, and the validated value replaces the requested one
                        ' when they differ. This cast needs Program to be a ProgramBase; any
                        ' exception falls back to the raw value.
                        newDur = IMMSTools.ValidateTimeInt(CType(Me.Program, ProgramBase).Controller, Me.Program.ProgramIndex - 1, Value)

                        If newDur <> Value Then
                            dDuration = newDur
                        Else
                            dDuration = Value
                        End If

                    Else
                        dDuration = Value
                    End If
                Catch ex As Exception
                    dDuration = Value
                End Try
            Else
                dDuration = Value
            End If

            ' Any assignment to Duration clears ApplyScale, including the one that happens when
            ' Clone copies this property.
            ApplyScale = False
            If Me.IsInitializing Then
                Exit Property
            End If

            ' Outside loading, the runtime is marked Modified and the parent program is marked
            ' Modified and flagged to send its runtimes. Through the DataStatus setter, this also
            ' marks the site's system Modified.
            If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then
                Me.DataStatus = SharedLib.DataStatus_e.Modified
                If Not Program Is Nothing Then
                    CType(Program, ProgramBase).SendRuntimes = True
                    CType(Program, ProgramBase).DataStatus = SharedLib.DataStatus_e.Modified
                End If
            End If
        End Set
    End Property
    Public Property ID() As Int32
        Get
            Return Me.nID
        End Get
        Set(ByVal Value As Int32)
            Me.nID = Value
        End Set
    End Property
    '-----------------
    Public Property StationDevice() As IStationDevice Implements ControllerEmulation.IRuntime.StationDevice
        Get
            Return Me.mStaDev
        End Get
        Set(ByVal Value As IStationDevice)
            mStaDev = Value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' prog must not be Nothing, because its index and ID are read and cached here; duration is
    ''' stored directly, without the validation or status changes done by the Duration setter.
    ''' </summary>
    Public Sub New(ByVal id As Int32, ByVal duration As Int32, ByVal prog As IProgram, ByVal staDev As IStationDevice)
        Me.nID = id
        Me.dDuration = duration
        Me.nProgramIndex = prog.ProgramIndex
        Me.myProg = prog
        Me.myProgramID = prog.ProgramID
        Me.mStaDev = staDev
    End Sub
#Region "Not Used at this time"

    Public Property ProgramStartTimes() As StartTimes Implements ControllerEmulation.IProgram.ProgramStartTimes
        Get

        End Get
        Set(ByVal Value As StartTimes)

        End Set
    End Property

    Public Function NextWaterDate(Optional ByVal fromDate As String = "1/1/1900") As String Implements ControllerEmulation.IProgram.NextWaterDate

    End Function


    Public ReadOnly Property AllSubEvents() As EMUSubEvents Implements ControllerEmulation.IProgram.AllSubEvents
        Get

        End Get
    End Property

    Public Property ProgramID() As Integer Implements ControllerEmulation.IProgram.ProgramID
        Get
            ' An attached program's ID is preferred over the cached value.
            If Not Me.Program Is Nothing Then
                Return Me.Program.ProgramID
            Else
                Return myProgramID
            End If
        End Get
        Set(ByVal Value As Integer)
            myProgramID = Value
        End Set
    End Property

    Public Property StartTimeProgramBands() As StartTimeProgramBands Implements ControllerEmulation.IProgram.StartTimeProgramBands
        Get

        End Get
        Set(ByVal Value As StartTimeProgramBands)

        End Set
    End Property

    Public Function ClearAllSubEvents() Implements IProgram.ClearAllSubEvents

    End Function



#End Region

#Region "Runtime Only"
    Public Property Program() As IProgram Implements IRuntime.Program
        Get
            Return Me.myProg
        End Get
        Set(ByVal Value As IProgram)
            ' Also refreshes the cached program ID through ProgramID's setter, so Value must not
            ' be Nothing.
            Me.myProg = Value
            Me.ProgramID = Value.ProgramID
        End Set
    End Property

    Public ReadOnly Property ControllerName() As String Implements IProgram.ControllerName
        Get
            If Not Program Is Nothing Then
                Return Program.ControllerName
            Else
                ' A placeholder string is returned instead of Nothing when no program is attached.
                Return "<No Parent Program for RuntimeBase>"
            End If
        End Get
    End Property

#End Region
#Region "Program Only"
    Public ReadOnly Property HasSSGRuntime() As Boolean Implements ControllerEmulation.IProgram.HasSSGRuntime
        Get
            ' Always False for a runtime.
            Dim hasSSG As Boolean = False
            Return hasSSG
        End Get
    End Property
    Public Property ProgramStackOverlapSetting() As ProgramStackOverlapSetting Implements IProgram.ProgramStackOverlapSetting
        Get
            ' Forwards to the parent program; the setter below ignores the value.
            Return Me.Program.ProgramStackOverlapSetting
        End Get
        Set(ByVal Value As ProgramStackOverlapSetting)
        End Set
    End Property

#End Region

#Region "Non Interface"
    Public Function GetStartTimeProgramBandRuntime(Optional ByVal emuOpt As EmulationOptions_e = EmulationOptions_e.EMU_Simple_e, Optional ByVal fromDate As String = "1/1/2000", Optional ByVal iDay As Int32 = 1) As Integer Implements IProgram.GetStartTimeProgramBandRuntime
    End Function
    ''' <summary>
    ''' Example: a BProgram runtime of 10 with a scale factor of 0.8 gives 0.8 * 10 * 60 = 480
    ''' seconds. Any exception is discarded and the function returns 0.
    ''' </summary>
    Public Function GetScaledRuntimInSeconds() As Double
        Try
            If TypeOf Me.Program Is BProgram Then
                Return GetRuntimeScaleFactor() * Me.Duration * 60
            Else
                Return GetRuntimeScaleFactor() * Me.Duration
            End If
        Catch ex As Exception
        End Try
    End Function
    Public Function GetStationDelayInSeconds() As Integer
        Try
            ' ACC programs carry their own station delay; any other program is treated as a
            ' BProgram, and the delay is read from its BController's valve delay. A failed cast
            ' ends in the empty Catch and returns 0.
            If TypeOf Me.Program Is ACCProgram Then
                Return CType(Me.Program, ACCProgram).StationDelay
            Else
                Return CType(CType(Me.Program, BProgram).Controller, BController).ValveDelay
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function GetRuntimeScaleFactor() As Double Implements IRuntime.GetRuntimeScaleFactor
        Try
            If Not Program Is Nothing Then
                ' ET-enabled programs are not season-scaled, so they return 1. A program that does
                ' not implement IETProgram makes this cast throw, and the Catch returns 1.
                If CType(Me.Program, IETProgram).IsEnabledForET = True Then
                    Return 1 'Percent free so .01 => return 1% 
                Else
                    If TypeOf Me.Program Is ACCProgram Then
                        Dim prog As ACCProgram = CType(Me.Program, ACCProgram)
                        ' Season adjust is a percentage: 80 gives a factor of 0.8. The program's
                        ' mode decides whether the controller's value or the program's own value
                        ' is used.
                        If prog.SeasonAdjustMode = IMMSEnums.ACCSeasonAdjustMode.ControllerLevelSeasonAdjust_e Then
                            Return prog.Controller.SeasonAdjust / 100
                        Else
                            Return prog.SeasonAdjust / 100
                        End If
                    ElseIf TypeOf Me.Program Is BProgram Then
                        ' SRC controllers are never season-scaled.
                        If CType(Program, BProgram).Controller.ControllerType = IMMSEnums.ControllerType_e.SRC_Controller Then
                            Return 1
                        Else
                            Dim prog As BProgram = CType(Me.Program, BProgram)
                            Return prog.Controller.SeasonAdjust / 100
                        End If
                    End If
                End If
            Else
                Return 1
            End If
        Catch ex As Exception
            Return 1
        End Try

    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim RB As RuntimeBase
        With Me

            ' Casting Nothing gives Nothing, so a null obj reaches the check below without
            ' failing.
            RB = CType(obj, RuntimeBase)
            If Not obj Is Nothing Then
                If TypeOf RB Is RuntimeBase Then
                    ' Station runtimes sort after SSG runtimes; inside the same kind they are
                    ' ordered by LocalID. Example: LocalIDs 5 and 3 give 2. Any other combination
                    ' falls through with no Return and yields 0.
                    If TypeOf .StationDevice Is Station Then
                        If TypeOf RB.StationDevice Is Station Then
                            Return CShort(.StationDevice.LocalID - RB.StationDevice.LocalID)
                        ElseIf TypeOf RB.StationDevice Is SSG Then
                            Return 1
                        End If
                    ElseIf TypeOf .StationDevice Is SSG Then
                        If TypeOf RB.StationDevice Is SSG Then
                            Return CShort(.StationDevice.LocalID - RB.StationDevice.LocalID)
                        ElseIf TypeOf RB.StationDevice Is Station Then
                            Return -1
                        End If

                    End If
                End If
            Else
                ' A null argument makes this runtime sort before it.
                Return -1
            End If
        End With
    End Function

    Public Property ProgramColor() As System.Drawing.Color Implements ControllerEmulation.IProgram.ProgramColor
        Get
            Try
                ' Forwards to the program; when there is no program, the exception is discarded
                ' and an empty Color is returned. Setting the property has no effect.
                Return Me.Program.ProgramColor
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As System.Drawing.Color)

        End Set
    End Property


#End Region

    ' ISystemDevice implementation
    Public ReadOnly Property DeviceID() As Integer Implements ISystemDevice.DeviceID
        Get
            ' The runtime's ID serves as its device ID.
            Return ID
        End Get
    End Property


    Public ReadOnly Property DeviceType() As DeviceType_e Implements ISystemDevice.DeviceType
        Get

            ' StationACC is tested before the plain Station test, so it gets its own device type
            ' even if it would also pass the Station test; any other device returns the default
            ' value.
            If TypeOf StationDevice Is StationACC Then
                Return DeviceType_e.RuntimeBase_Station_e
                'Ver 9.0 Moved GE_Station_e to handle SSG properly
            ElseIf TypeOf StationDevice Is SSG Then
                Return DeviceType_e.GE_StationGroup_e
            ElseIf TypeOf StationDevice Is Station Then
                Return DeviceType_e.GE_Station_e
            End If
        End Get
    End Property
    Public Property DataStatus() As SharedLib.DataStatus_e Implements ControllerEmulation.SharedLib.IDataObject.DataStatus
        Get
            Return MDataStatus
        End Get
        Set(ByVal NewDataStatus As SharedLib.DataStatus_e)
            ' Only transitions that IMMSTools.IsNewstatusValid accepts are applied; a rejected
            ' status is ignored silently.
            If _
                (IMMSTools.IsNewstatusValid(MDataStatus, NewDataStatus)) Then
                MDataStatus = NewDataStatus
                Select Case MDataStatus
                    Case SharedLib.DataStatus_e.Add, SharedLib.DataStatus_e.Modified, SharedLib.DataStatus_e.Removed
                        ' Any pending change (Add, Modified or Removed) marks the whole site's
                        ' system Modified, so Program must be a ProgramBase with a controller and
                        ' site.
                        CType(Program, ProgramBase).Controller.Site.System.DataStatus = SharedLib.DataStatus_e.Modified
                    Case Else
                        'nop
                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the DataStatus setter, this skips the transition check and marks the system Modified
    ''' on any change of value; exceptions are discarded.
    ''' </summary>
    Public Sub SetDataStatusTwo(ByVal ds As ControllerEmulation.SharedLib.DataStatus_e)
        Try
            If Me.MDataStatus <> ds Then
                MDataStatus = ds
                CType(Program, ProgramBase).Controller.Site.System.DataStatus = SharedLib.DataStatus_e.Modified
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function RunsToday(ByVal dtVal As Date) As Boolean Implements ControllerEmulation.IProgram.RunsToday

    End Function

    Public Function GetFlowUnits() As ControllerEmulation.FlowUnit_e Implements ISystemDevice.GetFlowUnits
        Try
            'trouble for BProgram
            Try
                ' Reads the flow unit from the site's system; if the chain cannot be reached, both
                ' Catch blocks discard the exception and the enum's default value is returned.
                Return CType(Program, ProgramBase).Controller.Site.System.WaterFlowUnit
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

    End Function

    Public Property ProgramName() As String Implements ControllerEmulation.IProgram.ProgramName
        Get
            Try
                ' Forwards to the parent program; without a program, Nothing is returned and
                ' setting the name does nothing.
                Return Me.Program.ProgramName
            Catch ex As Exception
            End Try

        End Get

        Set(ByVal Value As String)
            Try
                Me.Program.ProgramName = Value
            Catch ex As Exception
            End Try
        End Set
    End Property
    'Revamped for Ver 6.0
    Public Property SafeName() As String
        Get
            ' Returns the program's SafeName, or Nothing when Program is missing or is not a
            ' ProgramBase; the setter stores nothing.
            Try
                Return CType(Program, ProgramBase).SafeName
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As String)
            Try
            Catch ex As Exception
            End Try
        End Set
    End Property

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function RefreshFromDB(ByRef conn As System.Data.IDbConnection, ByVal getParam As Object) As Boolean Implements ControllerEmulation.SharedLib.IDataObject.RefreshFromDB

    End Function

    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) _
          As Boolean Implements ControllerEmulation.SharedLib.IDataObject.WriteToDB
        Try
            ' The database call is chosen by the pending status and by whether the device is a
            ' Station or an SSG. Any other status or device type writes nothing and still returns
            ' True.
            Select Case MDataStatus
                Case ControllerEmulation.SharedLib.DataStatus_e.Add



                    If TypeOf (StationDevice) Is Station Then
                        IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddNewRunTime(Conn, Me, False)
                    ElseIf TypeOf (StationDevice) Is SSG Then
                        IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.AddRunTimeSSG(Conn, Me, False)
                    End If


                Case ControllerEmulation.SharedLib.DataStatus_e.Removed
                    If TypeOf (StationDevice) Is Station Then
                        IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteRunTime(Conn, Me)
                    ElseIf TypeOf (StationDevice) Is SSG Then
                        IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.DeleteRunTimeSSG(Conn, Me)
                    End If

                Case ControllerEmulation.SharedLib.DataStatus_e.Modified
                    If TypeOf (StationDevice) Is Station Then

                        IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyRunTime(Conn, Me)

                    ElseIf TypeOf (StationDevice) Is SSG Then

                        IMSCore.IMMSSQLDBAccess.IMMSSQL2005DBAccess.ModifyRunTimeSSG(Conn, Me)
                    End If


            End Select
            ' DataStatus is left as it was; resetting it after a successful write is up to the
            ' caller.
            Return True

        Catch ex As Exception
            ' Any exception from the database calls is reported only as a False result.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the status directly, with no transition check and no propagation to the program or
    ''' system.
    ''' </summary>
    Public Sub SetDS(ByVal ds As ControllerEmulation.SharedLib.DataStatus_e)
        Me.MDataStatus = ds
    End Sub

    ''' <summary>
    ''' Does not change this runtime's own status; the given status is written straight to the
    ''' site's system, except while loading.
    ''' </summary>
    Public Sub SetDataStatus(ByVal dstatus As ControllerEmulation.SharedLib.DataStatus_e) Implements IProgram.SetDataStatus
        If Not ControllerEmulation.SharedLib.LoadStatusManager.IsLoading Then

            CType(Program, ProgramBase).Controller.Site.System.DataStatus = dstatus
        End If
    End Sub

    'Ver 4.6
    Public ReadOnly Property ParentController() As ControllerEmulation.IController Implements IProgram.ParentController
        Get
            Try
                ' Returns the program's parent controller, or Nothing when there is no program.
                Return Me.Program.ParentController
            Catch ex As Exception
            End Try
        End Get
    End Property
    'New 5.3 clone *******************
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Any failure outside the inner handlers makes Clone return Nothing.
        Try
            Dim myClone As Object
            ' Requires a parameterless constructor, which this class provides.
            myClone = Activator.CreateInstance(Me.GetType())

            'DEFINITIONS
            Dim myCloneInfo As System.Reflection.FieldInfo()
            Dim myObjectType, myCloneType, myEnumerableType, myDictionaryType, myListType As System.Type
            Dim myValue As Object
            Dim myCloneable As ICloneable
            Dim myEnumerable As System.Collections.IEnumerable
            Dim myDictionaryEntry As System.Collections.DictionaryEntry
            Dim index As Integer
            Dim myPropertyList, myPropertyInfo As System.Reflection.PropertyInfo()
            Dim x As Integer


            


            ' FIELDS
            ' =================================================================
            Dim myFieldInfo As System.Reflection.FieldInfo
            Dim myFieldList As System.Reflection.FieldInfo()

            x = 0
            ' GetFields with no binding flags returns only public fields, so the private fields
            ' declared above are not copied in this pass. The clone's field array and the source's
            ' field array come from the same type and are paired by position through x.
            myCloneInfo = myClone.GetType().GetFields
            myFieldList = Me.GetType().GetFields()

            For Each myFieldInfo In myFieldList
                myObjectType = myFieldInfo.FieldType
                myCloneType = myObjectType.GetInterface("ICloneable", True)

                ' Fields whose type implements ICloneable get a cloned value; all other fields are
                ' copied as they are.
                If Not myCloneType Is Nothing Then
                    myCloneable = CType(myFieldInfo.GetValue(Me), ICloneable)
                    Try
                        myCloneInfo(x).SetValue(myClone, myCloneable.Clone())
                    Catch ex As Exception
                        Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        handler.HandleException(ex, True)
                    End Try
                Else
                    Try
                        myCloneInfo(x).SetValue(myClone, myFieldInfo.GetValue(Me))
                    Catch ex As Exception
                        Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                        handler.HandleException(ex, True)
                    End Try
                End If

                ' After the copy, each element of an enumerable field is cloned in place into the
                ' clone's list or dictionary. For lists, position index must already exist in the
                ' clone's list.
                myEnumerableType = myFieldInfo.FieldType.GetInterface("IEnumerable", True)
                If Not myEnumerableType Is Nothing Then

                    myEnumerable = CType(myFieldInfo.GetValue(Me), System.Collections.IEnumerable)

                    myListType = myCloneInfo(x).FieldType.GetInterface("IList", True)
                    myDictionaryType = myCloneInfo(x).FieldType.GetInterface("IDictionary", True)

                    index = 0

                    If Not myListType Is Nothing Then

                        Dim myList As System.Collections.IList = CType(myCloneInfo(x).GetValue(myClone), System.Collections.IList)

                        For Each myValue In myEnumerable
                            myObjectType = CType(myValue, Object).GetType().GetInterface("ICloneable", True)
                            If Not myObjectType Is Nothing Then
                                myCloneable = CType(myValue, ICloneable)
                                myList.Item(index) = myCloneable.Clone()
                            End If
                            index = index + 1
                        Next

                    ElseIf Not myDictionaryType Is Nothing Then

                        Dim myDictionary As System.Collections.IDictionary = CType(myCloneInfo(x).GetValue(myClone), System.Collections.IDictionary)
                        index = 0

                        For Each myDictionaryEntry In myEnumerable
                            myObjectType = CType(myDictionaryEntry.Value, Object).GetType().GetInterface("ICloneable", True)
                            If Not myObjectType Is Nothing Then
                                myCloneable = CType(myDictionaryEntry.Value, ICloneable)
                                myDictionary.Item(myDictionaryEntry.Key) = myCloneable.Clone()
                            End If
                            index = index + 1
                        Next

                    End If

                End If
                x = x + 1
            Next

            ' PROPERTIES
            ' =================================================================

            Try

                Dim myPropertyObjectType As System.Type
                ' The property pass runs each writable public property's setter on the clone.
                ' Setters such as Duration and DataStatus therefore apply their own validation and
                ' status side effects while the copy is made.
                myPropertyInfo = myClone.GetType().GetProperties
                x = 0
                myPropertyList = Me.GetType().GetProperties()

                For Each myProperty As System.Reflection.PropertyInfo In myPropertyList
                    ' Skips indexers named Item, which would need index arguments.
                    If myProperty.Name <> "Item" Then

                        myPropertyObjectType = myProperty.PropertyType.GetInterface("ICloneable", True)

                        If Not myPropertyObjectType Is Nothing Then
                            myCloneable = CType(myProperty.GetValue(Me, Nothing), ICloneable)
                            ' Read-only properties are skipped, even when their type is cloneable.
                            If myProperty.CanWrite Then
                                Try
                                    myPropertyInfo(x).SetValue(myClone, myCloneable.Clone(), Nothing)
                                Catch ex As Exception
                                    Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    handler.HandleException(ex, True)
                                End Try
                            End If
                        Else
                            If myProperty.CanWrite Then
                                Try
                                    myPropertyInfo(x).SetValue(myClone, myProperty.GetValue(Me, Nothing), Nothing)

                                Catch ex As Exception
                                    Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                                    handler.HandleException(ex, True)
                                End Try
                            End If

                        End If

                        myPropertyObjectType = myProperty.PropertyType.GetInterface("IEnumerable", True)

                        ' As in the field pass, the elements of an enumerable property are cloned
                        ' into the collection that the clone's property returns, matched by
                        ' position for lists and by key for dictionaries.
                        If Not myPropertyObjectType Is Nothing Then
                            myEnumerable = CType(myProperty.GetValue(Me, Nothing), System.Collections.IEnumerable)

                            myListType = myPropertyInfo(x).PropertyType.GetInterface("IList", True)
                            myDictionaryType = myPropertyInfo(x).PropertyType.GetInterface("IDictionary", True)

                            index = 0

                            If Not myListType Is Nothing Then
                                Dim myList As System.Collections.IList = CType(myPropertyInfo(x).GetValue(myClone, Nothing), System.Collections.IList)

                                For Each myValue In myEnumerable
                                    myCloneType = CType(myValue, Object).GetType().GetInterface("ICloneable", True)
                                    If Not myCloneType Is Nothing Then
                                        myCloneable = CType(myValue, ICloneable)
                                        myList.Item(index) = myCloneable.Clone()
                                    End If
                                    index = index + 1
                                Next

                            ElseIf Not myDictionaryType Is Nothing Then

                                Dim myDictionary As System.Collections.IDictionary = CType(myPropertyInfo(x).GetValue(myClone, Nothing), System.Collections.IDictionary)
                                index = 0

                                For Each myDictionaryEntry In myEnumerable
                                    myCloneType = CType(myDictionaryEntry.Value, Object).GetType().GetInterface("ICloneable", True)
                                    If Not myCloneType Is Nothing Then
                                        myCloneable = CType(myDictionaryEntry.Value, ICloneable)
                                        myDictionary.Item(myDictionaryEntry.Key) = myCloneable.Clone()
                                    End If
                                    index = index + 1
                                Next

                            End If

                        End If

                    End If
                    x = x + 1
                Next
            Catch ex As Exception
                ' One failure in the property pass stops the pass; properties already set stay on
                ' the clone, which is still returned.
                Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                handler.HandleException(ex, True)
            End Try
            Return myClone

        Catch ex As Exception

        End Try
    End Function
End Class
' ********************************************
End Namespace
