Imports ControllerEmulation

' Test doubles of the controller and program classes that 022 supplies in the program. The
' emulator picks its band class by the program's type name, so the program double is ACCProgram.

Public Class TestController
    Implements IController

    Public Programs As New ArrayList
    ''' <summary>
    ''' Backs the ControllerMode property, so a test may set either the field or the property, and
    ''' both start as Conventional_e.
    ''' </summary>
    Public Mode As ControllerMode_e = ControllerMode_e.Conventional_e
    ''' <summary>
    ''' Returned only by GetMaxAvailableSlots, so tests can change the available slots while
    ''' ProgramSlots stays fixed at 6.
    ''' </summary>
    Public MaxSlots As Integer = 6
    Public Emulator As Emulator
    Public Family As ControllerFamily_e = ControllerFamily_e.ACCFamily
    Public ControllerNonWaterWindows As New ArrayList

    ''' <summary>
    ''' Builds or reuses a program, sets its fields, gives it one start time and appends it to
    ''' Programs. Passing p lets a test supply a subclass such as BProgram; any existing start times
    ''' on a supplied p are kept, and the new one is added after them.
    ''' </summary>
    Public Function AddProgram(ByVal index As Integer, ByVal setting As ProgramStackOverlapSetting, ByVal start As String, ByVal runtime As Integer, Optional ByVal p As ACCProgram = Nothing) As ACCProgram
        If p Is Nothing Then p = New ACCProgram
        ' ProgramID and ProgramIndex both take index, and ParentCtl points back here, so the
        ' program's ParentController returns this controller.
        p.ProgramIndex = index : p.ProgramID = index : p.Setting = setting : p.Runtime = runtime : p.ParentCtl = Me
        ' The second argument is index * 10, so index 3 gives 30. Distinct indices therefore give
        ' each program a distinct value there.
        p.ProgramStartTimes.add(New StartTime(start, index * 10, 1, p))
        ' No duplicate check is made, so calling AddProgram twice with the same index adds two
        ' entries. The order of AddProgram calls is the order EmulatorPrograms yields.
        Programs.Add(p)
        Return p
    End Function

    Public Property ControllerID As Integer Implements IController.ControllerID
    Public Property ControllerName As String = "C1" Implements IController.ControllerName
    ''' <summary>
    ''' Returns the Programs list itself rather than a copy, so programs added after this is read
    ''' are still seen through it.
    ''' </summary>
    Public ReadOnly Property EmulatorPrograms As ArrayList Implements IController.EmulatorPrograms
        Get
            Return Programs
        End Get
    End Property
    Public Property ControllerMode As ControllerMode_e Implements IController.ControllerMode
        Get
            Return Mode
        End Get
        Set(value As ControllerMode_e)
            Mode = value
        End Set
    End Property
    Public Property SmartstackSSGMode As ACCSmartstackSSGMode_e Implements IController.SmartstackSSGMode
    Public ReadOnly Property ControllerFamily As ControllerFamily_e Implements IController.ControllerFamily
        Get
            Return Family
        End Get
    End Property
    Public ReadOnly Property ProgramSlots As Integer Implements IController.ProgramSlots
        Get
            Return 6
        End Get
    End Property
    Public Property LastCheckedFlow As String Implements IController.LastCheckedFlow
    Public Property GraphicObject As EmuRectangleGraphic Implements IDrawableItem.GraphicObject
    Public Function GetMaxAvailableSlots() As Integer Implements IController.GetMaxAvailableSlots
        Return MaxSlots
    End Function
    Public Function GetParentSite() As ISiteObject Implements IController.GetParentSite
        Return Nothing
    End Function
    Public Function GetHistoricalFlowDetails(daysBack As Integer) As ICollection Implements IController.GetHistoricalFlowDetails
        Return Nothing
    End Function
    Public Function GetFlowDetailsForMonth(dtMonth As Date) As ICollection Implements IController.GetFlowDetailsForMonth
        Return Nothing
    End Function
    ''' <summary>
    ''' Nothing converted to an enum return type gives that enum's zero value, and the same holds
    ''' for GetControllerWaterFlowSetting.
    ''' </summary>
    Public Function GetSystemWaterFlowUnit() As FlowUnit_e Implements IController.GetSystemWaterFlowUnit
        Return Nothing
    End Function
    Public Function GetControllerWaterFlowSetting() As WaterFlowSetting_e Implements IController.GetControllerWaterFlowSetting
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns ControllerName, which starts as "C1" unless a test sets it.
    ''' </summary>
    Public Function GetFullName() As String Implements IController.GetFullName
        Return ControllerName
    End Function
    Public Function GetTodayFlow() As String Implements IController.GetTodayFlow
        Return ""
    End Function
    Public Function GetThisWeekFlow() As String Implements IController.GetThisWeekFlow
        Return ""
    End Function
    Public Function GetThisMonthFlow() As String Implements IController.GetThisMonthFlow
        Return ""
    End Function
    Public Function GetThisYearFlow() As String Implements IController.GetThisYearFlow
        Return ""
    End Function
    Public Function GetYesterdayFlow() As String Implements IController.GetYesterdayFlow
        Return ""
    End Function
    Public Function GetLastWeekFlow() As String Implements IController.GetLastWeekFlow
        Return ""
    End Function
    Public Function GetLastMonthFlow() As String Implements IController.GetLastMonthFlow
        Return ""
    End Function
    Public Function GetLastYearFlow() As String Implements IController.GetLastYearFlow
        Return ""
    End Function
    Public Function GetPosition() As PointF Implements IDrawableItem.GetPosition
        Return PointF.Empty
    End Function
End Class

''' <summary>Runs every day, with one fixed runtime (seconds) for each of its start times.</summary>
Public Class ACCProgram
    Implements IProgram, IACCProgram

    ''' <summary>
    ''' Returned by GetStartTimeProgramBandRuntime whatever emulation option, date or day is passed,
    ''' so every start time of the program gets this same runtime.
    ''' </summary>
    Public Runtime As Integer
    ''' <summary>
    ''' Nothing until a test assigns it; NonWaterWindowRef exposes it read-only.
    ''' </summary>
    Public NonWaterWindow As INonWaterWindow
    Public Property StationDelay As Integer Implements IACCProgram.StationDelay
    Public ReadOnly Property NonWaterWindowRef As INonWaterWindow Implements IACCProgram.NonWaterWindowRef
        Get
            Return NonWaterWindow
        End Get
    End Property
    ''' <summary>
    ''' AddProgram writes this field directly, and the ProgramStackOverlapSetting property reads and
    ''' writes the same value.
    ''' </summary>
    Public Setting As ProgramStackOverlapSetting
    Public ParentCtl As IController

    Public Property ProgramID As Integer Implements IProgram.ProgramID
    Public Property ProgramIndex As Integer Implements IProgram.ProgramIndex
    Public Property ProgramColor As Color = Color.Blue Implements IProgram.ProgramColor
    Public Property ProgramStartTimes As New StartTimes Implements IProgram.ProgramStartTimes
    Public Property ProgramName As String Implements IProgram.ProgramName
    Public Property ProgramStackOverlapSetting As ProgramStackOverlapSetting Implements IProgram.ProgramStackOverlapSetting
        Get
            Return Setting
        End Get
        Set(value As ProgramStackOverlapSetting)
            Setting = value
        End Set
    End Property
    Public Property StartTimeProgramBands As New StartTimeProgramBands Implements IProgram.StartTimeProgramBands
    Public Property GraphicObject As EmuRectangleGraphic Implements IDrawableItem.GraphicObject
    ''' <summary>
    ''' Auto-property that nothing in this class assigns, so it reads Nothing rather than the parent
    ''' controller's name.
    ''' </summary>
    Public ReadOnly Property ControllerName As String Implements IProgram.ControllerName
    Public ReadOnly Property ParentController As IController Implements IProgram.ParentController
        Get
            Return ParentCtl
        End Get
    End Property
    ''' <summary>
    ''' AllSubEvents reads Nothing and HasSSGRuntime reads False, since neither is assigned here.
    ''' </summary>
    Public ReadOnly Property AllSubEvents As EMUSubEvents Implements IProgram.AllSubEvents
    Public ReadOnly Property HasSSGRuntime As Boolean Implements IProgram.HasSSGRuntime
    ''' <summary>
    ''' Hands back fromDate unchanged, so with no argument the result is "1/1/1900".
    ''' </summary>
    Public Function NextWaterDate(Optional fromDate As String = "1/1/1900") As String Implements IProgram.NextWaterDate
        Return fromDate
    End Function
    Public Function GetStartTimeProgramBandRuntime(Optional emuOpt As EmulationOptions_e = EmulationOptions_e.EMU_Simple_e, Optional fromDate As String = "1/1/2000", Optional iDay As Integer = 1) As Integer Implements IProgram.GetStartTimeProgramBandRuntime
        Return Runtime
    End Function
    ''' <summary>
    ''' Touches no state and returns Nothing.
    ''' </summary>
    Public Function ClearAllSubEvents() As Object Implements IProgram.ClearAllSubEvents
        Return Nothing
    End Function
    Public Function RunsToday(dtVal As Date) As Boolean Implements IProgram.RunsToday
        Return True
    End Function
    ''' <summary>
    ''' Ignores the status; nothing in the double records it.
    ''' </summary>
    Public Sub SetDataStatus(dstatus As SharedLib.DataStatus_e) Implements IProgram.SetDataStatus
    End Sub
    Public Function GetPosition() As PointF Implements IDrawableItem.GetPosition
        Return PointF.Empty
    End Function
End Class

''' <summary>A B controller's program: the emulator picks its band class by this type name.</summary>
Public Class BProgram
    Inherits ACCProgram
End Class

''' <summary>repeatType is read late-bound by the Gantt: 0 once, 1 daily, 2 weekly, 3 monthly.</summary>
Public Class TestNonWaterWindow
    Implements INonWaterWindow

    ''' <summary>
    ''' Kept as a public field named repeatType because it is looked up late-bound by name, so
    ''' renaming it or turning it into something else can break that lookup.
    ''' </summary>
    Public repeatType As Integer
    ''' <summary>
    ''' StartTime and EndTime go through their interface properties, while repeat is stored only in
    ''' the repeatType field.
    ''' </summary>
    Public Sub New(ByVal startTime As Date, ByVal endTime As Date, ByVal repeat As Integer)
        Me.StartTime = startTime : Me.EndTime = endTime : repeatType = repeat
    End Sub
    Public Property StartTime As Date Implements INonWaterWindow.StartTime
    Public Property EndTime As Date Implements INonWaterWindow.EndTime
    ''' <summary>
    ''' Starts True, so a test must set it to False to mark a window as not in use.
    ''' </summary>
    Public Property InUse As Boolean = True Implements INonWaterWindow.InUse
    Public Property GraphicObject As EmuRectangleGraphic Implements IDrawableItem.GraphicObject
    Public Function GetPosition() As PointF Implements IDrawableItem.GetPosition
        Return PointF.Empty
    End Function
End Class
