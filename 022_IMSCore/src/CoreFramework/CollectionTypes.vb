' Defines collection and item types that sit between controller station objects and editable
' settings lists, plus a fixed-size manual list and a flow-summary row.
' StationSettingsColl.AutoPopulate walks a controller's stations, makes each station's flow unit
' and flow setting agree with the controller, then wraps each one in a settings item.
' BasicStationSettingsItem copies station values into its own fields, and its property setters
' write changes back to the referenced Station. ACCStationSettingsItem does the same for SSG or
' StationACC objects through late-bound CallByName calls. Flow is kept in two forms, stored and
' displayed, which UpdateDisplayedFlow and the DisplayedFlow setter convert between by Units.
Imports ControllerEmulation

Namespace CoreFramework
''' <summary>
''' Typed list of CustomManual objects built on CollectionBase. It can be serialized and holds at
''' most MAXMANUALS entries.
''' </summary>
<Serializable()> Public Class CustomManuals
    Inherits CollectionBase
    ''' <summary>
    ''' Upper bound checked by Add. With four items held, a fifth Add leaves the list unchanged.
    ''' </summary>
    Const MAXMANUALS As Integer = 4
    Dim defaultCustomManual As CustomManual
    Default Public Property Item(ByVal index As Integer) As CustomManual
        Get
            Try
                ' Any failure, such as an index past the end, is caught and returns Nothing, so
                ' callers must test for Nothing rather than expect an exception.
                Return CType(Me.InnerList(index), CustomManual)
            Catch ex As Exception
                Return Nothing
            End Try

        End Get
        Set(ByVal Value As CustomManual)
            ' Unlike the getter, the setter is not guarded, so an out-of-range index throws to the
            ' caller.
            Me.InnerList(index) = CType(Value, CustomManual)
        End Set
    End Property
    Public Sub Add(ByVal cm As CustomManual)
        ' Adds only while the list holds fewer than MAXMANUALS items. Later calls are ignored
        ' without error.
        If InnerList.Count < MAXMANUALS Then
            InnerList.Add(cm)
        End If
    End Sub
    Public Sub Remove(ByVal cm As CustomManual)
        ' ArrayList.Remove does nothing when the manual is not in the list.
        MyBase.InnerList.Remove(cm)
    End Sub
    Public Sub ObjectRemoved(ByVal cm As CustomManual)
        ' Same removal as Remove, but any exception is swallowed, so callers reacting to an object
        ' being removed never see a failure here.
        Try
            MyBase.InnerList.Remove(cm)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' List of station settings items built from a controller. It holds BasicStationSettingsItem
''' entries, or the ACCStationSettingsItem subclass for ACC controllers.
''' </summary>
Public Class StationSettingsColl
    Inherits CollectionBase

    ''' <summary>
    ''' Shared exception reporter used by AutoPopulate.
    ''' </summary>
    Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Rebuilds the list from the controller's stations and changes each Station object in place so
    ''' that its WaterFlowUnit follows the controller's WaterFlowUnits and its WaterFlowSetting
    ''' follows that unit. Stations that are Nothing are skipped. Controllers that are neither
    ''' BController nor ACCController leave the list empty.
    ''' </summary>
    Public Sub AutoPopulate(ByVal ctlr As ControllerBase)
        Try
            Dim idx As Integer
            ' The list is cleared first, so a failure partway through leaves only the items added
            ' before the exception.
            MyBase.InnerList.Clear()
            If TypeOf ctlr Is BController Then
                For idx = 0 To ctlr.StationList.Count - 1
                    Dim currentStation As Station = ctlr.StationList.Item(idx)
                    If Not currentStation Is Nothing Then
                        ' Maps the controller-wide setting to a unit: GPH and GPM give Gallons,
                        ' LPM gives Liters, M3PH gives CubicMeters. Any other controller value
                        ' leaves the station's unit as it is.
                        Select Case ctlr.WaterFlowUnits
                            Case WaterFlowSetting_e.GPH
                                If currentStation.WaterFlowUnit <> FlowUnit_e.Gallons Then
                                    currentStation.WaterFlowUnit = FlowUnit_e.Gallons
                                End If
                            Case WaterFlowSetting_e.GPM
                                If currentStation.WaterFlowUnit <> FlowUnit_e.Gallons Then
                                    currentStation.WaterFlowUnit = FlowUnit_e.Gallons
                                End If
                            Case WaterFlowSetting_e.LPM
                                If currentStation.WaterFlowUnit <> FlowUnit_e.Liters Then
                                    currentStation.WaterFlowUnit = FlowUnit_e.Liters
                                End If
                            Case WaterFlowSetting_e.M3PH
                                If currentStation.WaterFlowUnit <> FlowUnit_e.CubicMeters Then
                                    currentStation.WaterFlowUnit = FlowUnit_e.CubicMeters
                                End If
                        End Select
                        ' Second pass makes the per-station setting agree with the unit just
                        ' chosen. It must run after the first Select because it reads the updated
                        ' WaterFlowUnit.
                        Select Case currentStation.WaterFlowUnit
                            Case FlowUnit_e.CubicMeters
                                If currentStation.WaterFlowSetting <> WaterFlowSetting_e.M3PH Then
                                    currentStation.WaterFlowSetting = WaterFlowSetting_e.M3PH
                                End If
                            Case FlowUnit_e.Gallons
                                ' For B controllers a gallons station keeps GPH or GPM. Only a
                                ' metric setting is replaced, for example LPM becomes GPM.
                                If currentStation.WaterFlowSetting = WaterFlowSetting_e.LPM Or currentStation.WaterFlowSetting = WaterFlowSetting_e.M3PH Then
                                    currentStation.WaterFlowSetting = WaterFlowSetting_e.GPM
                                End If
                            Case FlowUnit_e.Liters
                                If currentStation.WaterFlowSetting <> WaterFlowSetting_e.LPM Then
                                    currentStation.WaterFlowSetting = WaterFlowSetting_e.LPM
                                End If
                        End Select
                        ' The item copies the station's values at construction, so it must be
                        ' built after both normalisation passes or it would show the old unit.
                        Dim vitem As New BasicStationSettingsItem(currentStation)
                        Me.Add(vitem)
                    End If
                Next
            ElseIf TypeOf ctlr Is ACCController Then
                Dim acc As ACCController = CType(ctlr, ACCController)
                ' Same normalisation as the B branch, using the typed ACC reference to reach its
                ' station list.
                For idx = 0 To acc.StationList.Count - 1
                    Dim currentStation As Station = acc.StationList.Item(idx)
                    If Not currentStation Is Nothing Then
                        Select Case ctlr.WaterFlowUnits
                            Case WaterFlowSetting_e.GPH
                                If currentStation.WaterFlowUnit <> FlowUnit_e.Gallons Then
                                    currentStation.WaterFlowUnit = FlowUnit_e.Gallons
                                End If
                            Case WaterFlowSetting_e.GPM
                                If currentStation.WaterFlowUnit <> FlowUnit_e.Gallons Then
                                    currentStation.WaterFlowUnit = FlowUnit_e.Gallons
                                End If
                            Case WaterFlowSetting_e.LPM
                                If currentStation.WaterFlowUnit <> FlowUnit_e.Liters Then
                                    currentStation.WaterFlowUnit = FlowUnit_e.Liters
                                End If
                            Case WaterFlowSetting_e.M3PH
                                If currentStation.WaterFlowUnit <> FlowUnit_e.CubicMeters Then
                                    currentStation.WaterFlowUnit = FlowUnit_e.CubicMeters
                                End If
                        End Select
                        Select Case currentStation.WaterFlowUnit
                            Case FlowUnit_e.CubicMeters
                                If currentStation.WaterFlowSetting <> WaterFlowSetting_e.M3PH Then
                                    currentStation.WaterFlowSetting = WaterFlowSetting_e.M3PH
                                End If
                            Case FlowUnit_e.Gallons
                                ' For ACC controllers a gallons station keeps GPH. Any other
                                ' setting, including LPM or M3PH, becomes GPM.
                                If currentStation.WaterFlowSetting = WaterFlowSetting_e.GPH Then
                                    If currentStation.WaterFlowSetting <> WaterFlowSetting_e.GPH Then
                                        currentStation.WaterFlowSetting = WaterFlowSetting_e.GPH
                                    End If
                                ElseIf currentStation.WaterFlowSetting <> WaterFlowSetting_e.GPM Then
                                    currentStation.WaterFlowSetting = WaterFlowSetting_e.GPM
                                End If
                            Case FlowUnit_e.Liters
                                If currentStation.WaterFlowSetting <> WaterFlowSetting_e.LPM Then
                                    currentStation.WaterFlowSetting = WaterFlowSetting_e.LPM
                                End If
                        End Select
                        ' The station is passed as the device reference. ACCObjectRef keeps it
                        ' only when it is an SSG or StationACC; otherwise the item's values stay
                        ' at their defaults.
                        Dim vitem As New ACCStationSettingsItem(currentStation)
                        Me.Add(vitem)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception during population is reported through the shared handler rather than
            ' rethrown.
            handler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts the ACC subclass too. Exceptions from the inner add are swallowed.
    ''' </summary>
    Public Sub Add(ByVal bsi As BasicStationSettingsItem)
        Try
            MyBase.InnerList.Add(bsi)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub Remove(ByVal bsi As BasicStationSettingsItem)
        Try
            MyBase.InnerList.Remove(bsi)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Settings item for ACC stations. It keeps its own backing fields in place of the base ones and
''' pushes each change to the device object in objACCref through late-bound property sets.
''' </summary>
Public Class ACCStationSettingsItem
    Inherits CoreFramework.BasicStationSettingsItem
    Implements IACCStationProperties

    Dim fdcdr As Single
    Dim flowalmd As Integer
    Dim flowalmdfmt As String
    Dim flowlimp As Integer
    Dim mv2 As Boolean
    Dim scyc As Integer
    Dim sflow As Single
    Dim smvalve As Boolean
    Dim sn As String
    Dim soakt As Integer
    Dim wfu As WaterFlowSetting_e
    ''' <summary>
    ''' Either an SSG or a StationACC, enforced by the ACCObjectRef setter. It is held as Object so
    ''' one item type serves both, with writes made by property name through CallByName.
    ''' </summary>
    Dim objACCref As Object
    Overrides ReadOnly Property FormattedLocalID() As String
        Get
            ' Pads LocalID to at least three digits, for example 7 gives "007". The base version
            ' uses two digits.
            Return String.Format(GenericCommManager.I18n.GetString("IMMS_STA_2203") + " {0:00#}", LocalID)
        End Get
    End Property
    ''' <summary>
    ''' Loads from an SSG into the backing fields directly rather than through the properties, so
    ''' loading does not write the same values back to the device.
    ''' </summary>
    Overloads Sub SetObjectValues(ByVal ssgRef As SSG)
        If ssgRef IsNot Nothing Then
            scyc = ssgRef.CycleTime
            wfu = ssgRef.WaterFlowSetting
            sflow = ssgRef.WaterFlow
            soakt = ssgRef.SoakTime
            flowalmd = ssgRef.FlowAlarmDelay
            Dim tspan As TimeSpan = TimeSpan.FromSeconds(flowalmd)
            ' Only the Minutes and Seconds parts are used: 95 seconds gives "1:35", while 3700
            ' seconds (1 h 1 min 40 s) gives "1:40" because the hour part is not included.
            flowalmdfmt = tspan.Minutes & ":" & Format(tspan.Seconds, "00")
            flowlimp = ssgRef.FlowLimitPercentage
            smvalve = ssgRef.MasterValve
            mv2 = ssgRef.MasterValve2
            sn = ssgRef.Name
            Me.LocalID = ssgRef.LocalID
            fdcdr = ssgRef.DecoderPowerFactor
            mflowDesignation = ssgRef.FlowDesignation
            Dim fle As New FlowDesignationEnumWrapper(mflowDesignation)
            mformatteddesignation = fle.ToString
            ' Called last because it reads Units and Flow, which are filled just above.
            UpdateDisplayedFlow()
        End If
    End Sub
    ''' <summary>
    ''' Same loading as the SSG overload, for a StationACC source.
    ''' </summary>
    Overloads Sub SetObjectValues(ByVal sr As StationACC)
        If sr IsNot Nothing Then
            scyc = sr.CycleTime
            soakt = sr.SoakTime
            smvalve = sr.MasterValve
            wfu = sr.WaterFlowSetting
            sflow = sr.WaterFlow
            flowalmd = sr.FlowAlarmDelay
            Dim tspan As TimeSpan = TimeSpan.FromSeconds(flowalmd)
            flowalmdfmt = tspan.Minutes & ":" & Format(tspan.Seconds, "00")
            flowlimp = sr.FlowLimitPercentage
            mv2 = sr.MasterValve2
            sn = sr.Name
            Me.LocalID = sr.LocalID
            fdcdr = sr.DecoderPowerFactor
            mflowDesignation = sr.FlowDesignation
            Dim fle As New FlowDesignationEnumWrapper(mflowDesignation)
            mformatteddesignation = fle.ToString
            UpdateDisplayedFlow()
        End If
    End Sub

    ''' <summary>
    ''' Designation used until a device is loaded or the property is set.
    ''' </summary>
    Dim mflowDesignation As IMMSEnums.ACCFlowDesignation_e = IMMSEnums.ACCFlowDesignation_e.IgnoreFlowData
    Property FlowDesignation() As IMMSEnums.ACCFlowDesignation_e Implements IACCStationProperties.FlowDesignation
        Get
            Return mflowDesignation
        End Get
        Set(ByVal Value As IMMSEnums.ACCFlowDesignation_e)
            ' Keeps the enum and its display text in step, then forwards the value to the device
            ' when one is attached.
            mflowDesignation = Value
            Dim fle As New FlowDesignationEnumWrapper(Value)
            mformatteddesignation = fle.ToString
            If objACCref IsNot Nothing Then CallByName(objACCref, "FlowDesignation", CallType.Set, Value)
        End Set
    End Property
    Dim mformatteddesignation As String
    Property FlowDesignationFormatted() As String
        Get
            Return mformatteddesignation
        End Get
        Set(ByVal value As String)
            Try
                ' The text is stored before parsing, so when the wrapper throws, the text holds
                ' the new value while mflowDesignation keeps the old one.
                mformatteddesignation = value
                ' An empty string clears the displayed text but changes neither the enum nor the
                ' device.
                If Len(value) = 0 Then Exit Property
                Dim fle As New FlowDesignationEnumWrapper(value)
                mflowDesignation = fle.Value
                ' CallByName resolves members by name through VB late binding, which ignores case,
                ' so the lower-case name reaches the same property.
                If objACCref IsNot Nothing Then CallByName(objACCref, "flowdesignation", CallType.Set, fle.Value)
            Catch ex As Exception
                Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                handler.HandleException(ex, True)
            End Try
        End Set
    End Property
    Property FlowAlarmDelayFormatted() As String
        Get
            Return flowalmdfmt
        End Get
        Set(ByVal value As String)
            Try
                flowalmdfmt = value

                If objACCref IsNot Nothing Then

                    ' Text with a colon is read as minutes:seconds by prefixing a zero hour:
                    ' "1:35" becomes "0:1:35", which parses to 95 seconds.
                    If InStr(value, ":", CompareMethod.Text) > 0 Then
                        Dim segts As String = "0:" & value
                        Dim segts2pass As TimeSpan = TimeSpan.Parse(segts)
                        ' The numeric field and the device are updated only when a device is
                        ' attached; without one, only the text changes.
                        flowalmd = segts2pass.TotalSeconds

                        CallByName(objACCref, "flowalarmdelay", CallType.Set, segts2pass.TotalSeconds)
                    Else
                        ' Text without a colon is taken as plain seconds through Val, so "90"
                        ' gives 90 and non-numeric text gives 0.
                        Dim segts2pass As TimeSpan = TimeSpan.FromSeconds(Val(value))
                        flowalmd = segts2pass.TotalSeconds
                        CallByName(objACCref, "flowalarmdelay", CallType.Set, segts2pass.TotalSeconds)
                    End If
                End If
            Catch ex As Exception
                Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
                handler.HandleException(ex, True)
            End Try

        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Property ACCObjectRef() As Object
        Get
            Return objACCref
        End Get
        Set(ByVal Value As Object)

            ' Values of any other type are ignored without error, leaving the previous reference
            ' and field values in place. SetObjectValues is chosen at run time by the value's
            ' actual type.
            If TypeOf Value Is SSG Or TypeOf Value Is StationACC Then
                objACCref = Value
                SetObjectValues(Value)
            End If

        End Set
    End Property
    Property DecoderPowerFactor() As Single Implements IACCStationProperties.DecoderPowerFactor
        Get
            Return fdcdr
        End Get
        Set(ByVal Value As Single)
            ' Clamps to the range 1.0 to 5.0 before storing and forwarding: 7.2 becomes 5.0 and
            ' 0.5 becomes 1.0.
            If Value < 1.0 Then Value = 1.0
            If Value > 5.0 Then Value = 5.0
            fdcdr = Value
            If objACCref IsNot Nothing Then CallByName(objACCref, "DecoderPowerFactor", CallType.Set, Value)
        End Set
    End Property
    Property FlowAlarmDelay() As Integer Implements IACCStationProperties.FlowAlarmDelay
        Get
            Return flowalmd
        End Get
        Set(ByVal Value As Integer)
            flowalmd = Value
            Dim tspan As TimeSpan = TimeSpan.FromSeconds(Value)
            ' Rebuilds the minutes:seconds text so FlowAlarmDelayFormatted stays in step with the
            ' numeric delay.
            flowalmdfmt = tspan.Minutes & ":" & Format(tspan.Seconds, "00")
            If objACCref IsNot Nothing Then CallByName(objACCref, "FlowAlarmDelay", CallType.Set, Value)
        End Set
    End Property
    Property FlowLimitPercentage() As Integer Implements IACCStationProperties.FlowLimitPercentage
        Get
            Return flowlimp
        End Get
        Set(ByVal Value As Integer)
            flowlimp = Value
            If objACCref IsNot Nothing Then CallByName(objACCref, "FlowLimitPercentage", CallType.Set, Value)
        End Set
    End Property
    Overrides Property Cycle() As Integer
        Get
            Return scyc
        End Get
        Set(ByVal Value As Integer)
            scyc = Value
            ' Each setter stores the value locally first, then writes it to the device under the
            ' device's own member name, such as CycleTime for Cycle.
            If objACCref IsNot Nothing Then CallByName(objACCref, "CycleTime", CallType.Set, Value)
        End Set
    End Property
    Overrides Property Flow() As Single
        Get
            Return sflow
        End Get
        Set(ByVal Value As Single)
            sflow = Value
            If objACCref IsNot Nothing Then CallByName(objACCref, "WaterFlow", CallType.Set, Value)
        End Set
    End Property
    ''' <summary>
    ''' Shadows rather than overrides, so code holding a BasicStationSettingsItem reference reaches
    ''' the base property and its Station reference, not this one.
    ''' </summary>
    Shadows Property MasterValve() As Boolean
        Get
            Return smvalve
        End Get
        Set(ByVal Value As Boolean)
            smvalve = Value
            If objACCref IsNot Nothing Then CallByName(objACCref, "MasterValve", CallType.Set, Value)
        End Set
    End Property
    Property MasterValve2() As Boolean Implements IACCStationProperties.MasterValve2
        Get
            Return mv2
        End Get
        Set(ByVal Value As Boolean)
            mv2 = Value
            If objACCref IsNot Nothing Then CallByName(objACCref, "mastervalve2", CallType.Set, Value)
        End Set
    End Property
    Overrides Property Name() As String
        Get
            Return sn
        End Get
        Set(ByVal Value As String)
            sn = Value
            If Me.ACCObjectRef IsNot Nothing Then
                Dim ls As String
                ' Asks the device for its formatted ID by name and removes the text "(ID)" from
                ' the new name, ignoring case, before trimming and writing it to the device. The
                ' local field keeps the unstripped value.
                Dim id As String = CallByName(Me.ACCObjectRef, "GetFormattedLocalID", CallType.Get)
                ls = "(" & id & ")"
                Dim replval As String = Replace(Value, ls, "", , , CompareMethod.Text)
                CallByName(objACCref, "Name", CallType.Set, Trim(replval))
            End If
        End Set
    End Property
    Overrides Property Soak() As Integer
        Get
            Return soakt
        End Get
        Set(ByVal Value As Integer)
            soakt = Value
            If objACCref IsNot Nothing Then CallByName(objACCref, "SoakTime", CallType.Set, Value)
        End Set
    End Property
    Overrides Property Units() As WaterFlowSetting_e
        Get
            Return wfu
        End Get
        Set(ByVal Value As WaterFlowSetting_e)
            wfu = Value
            ' Sets the flow setting through the IStationDevice interface rather than by name, so
            ' an attached object that does not implement it throws here.
            If objACCref IsNot Nothing Then CType(objACCref, IStationDevice).WaterFlowSetting = Value
        End Set
    End Property

    ''' <summary>
    ''' Calls the parameterless base constructor, so the base StationRef stays Nothing.
    ''' UpdateDisplayedFlow therefore takes its conversion branch for items built this way.
    ''' </summary>
    Public Sub New(ByRef staRef As ControllerEmulation.IStationDevice)
        MyBase.New()
        ACCObjectRef = staRef
    End Sub
End Class

''' <summary>
''' Editable view of one Station. Values are copied in on StationRef assignment; each setter updates
''' the field and, when a station is attached, the matching Station member.
''' </summary>
Public Class BasicStationSettingsItem
    Implements IStationSettingsProperties

    Dim scyc As Integer
    Dim soakt As Integer
    Dim sflow As Double
    Dim stsmval As Boolean
    Dim sname As String
    Dim lid As Integer
    Dim sflowdisplayed As Double
    Dim staRef As Station
    Dim wfu As WaterFlowSetting_e = WaterFlowSetting_e.GPM
    Dim handler As New L337Toolkit.UnexpectedExceptionHandler("IMMSSystem")
    ''' <summary>
    ''' Derives sflowdisplayed from Flow and Units. Stations on a BController are only rounded;
    ''' otherwise, or with no station, Flow is multiplied by a factor per setting. A Units value
    ''' outside the four cases leaves the displayed value unchanged.
    ''' </summary>
    Sub UpdateDisplayedFlow()
        If StationRef IsNot Nothing Then

            ' One decimal place for the gallon and litre settings and two for M3PH, for example
            ' 12.345 in M3PH shows as 12.35 (Math.Round rounds midpoints to even).
            If TypeOf StationRef.Controller Is BController Then
                Select Case Units
                    Case WaterFlowSetting_e.GPH
                        sflowdisplayed = Math.Round(Flow, 1)
                    Case WaterFlowSetting_e.GPM
                        sflowdisplayed = Math.Round(Flow, 1)
                    Case WaterFlowSetting_e.LPM
                        sflowdisplayed = Math.Round(Flow, 1)
                    Case WaterFlowSetting_e.M3PH
                        sflowdisplayed = Math.Round(Flow, 2)
                End Select
            Else
                ' Worked case: Flow 2.5 with GPH gives 150.0; with LPM, 2.5 × 3.785 = 9.4625,
                ' shown as 9.5.
                Select Case Units
                    Case WaterFlowSetting_e.GPH
                        sflowdisplayed = Math.Round(Flow * 60.0, 1)
                    Case WaterFlowSetting_e.GPM
                        sflowdisplayed = Math.Round(Flow, 1)
                    Case WaterFlowSetting_e.LPM
                        sflowdisplayed = Math.Round(Flow * 3.785, 1)
                    Case WaterFlowSetting_e.M3PH
                        sflowdisplayed = Math.Round(Flow * 0.22712470704, 2)
                End Select
            End If
        Else
            ' Without a station, the same conversions as the non-B branch apply.
            Select Case Units
                Case WaterFlowSetting_e.GPH
                    sflowdisplayed = Math.Round(Flow * 60.0, 1)
                Case WaterFlowSetting_e.GPM
                    sflowdisplayed = Math.Round(Flow, 1)
                Case WaterFlowSetting_e.LPM
                    sflowdisplayed = Math.Round(Flow * 3.785, 1)
                Case WaterFlowSetting_e.M3PH
                    sflowdisplayed = Math.Round(Flow * 0.22712470704, 2)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Sets only the shown value, rounded to two places, and leaves Flow and the station untouched.
    ''' </summary>
    Sub SetDisplayedFlow(ByVal dblFlow As Double)
        sflowdisplayed = Math.Round(dblFlow, 2)
    End Sub
    Property DisplayedFlow() As Double
        Get
            Return sflowdisplayed
        End Get
        Set(ByVal Value As Double)
            ' Inverse of UpdateDisplayedFlow: the entered value is shown as typed, after rounding,
            ' and Flow is set to it divided by the same factor. Flow is overridable, so on ACC
            ' items this also writes to the device.
            If Me.StationRef IsNot Nothing Then
                If TypeOf StationRef.Controller Is BController Then
                    Select Case Units
                        Case WaterFlowSetting_e.GPH
                            Flow = Math.Round(Value, 1)
                            sflowdisplayed = Math.Round(Value, 1)
                        Case WaterFlowSetting_e.GPM
                            Flow = Math.Round(Value, 1)
                            sflowdisplayed = Math.Round(Value, 1)
                        Case WaterFlowSetting_e.LPM
                            Flow = Math.Round(Value, 1)
                            sflowdisplayed = Math.Round(Value, 1)
                        Case WaterFlowSetting_e.M3PH
                            Flow = Math.Round(Value, 2)
                            sflowdisplayed = Math.Round(Value, 2)
                    End Select

                Else
                    Select Case Units
                        Case WaterFlowSetting_e.GPH
                            ' Worked case: entering 150 with GPH stores Flow 150 / 60 = 2.5.
                            ' Entering 9.5 with LPM stores 9.5 / 3.785 ≈ 2.51, rounded to 2.5.
                            Flow = Math.Round(Value * (1 / 60), 1)
                            sflowdisplayed = Math.Round(Value, 1)
                        Case WaterFlowSetting_e.GPM
                            Flow = Math.Round(Value, 1)
                            sflowdisplayed = Math.Round(Value, 1)
                        Case WaterFlowSetting_e.LPM
                            Flow = Math.Round(Value * (1 / 3.785), 1)
                            sflowdisplayed = Math.Round(Value, 1)
                        Case WaterFlowSetting_e.M3PH
                            ' Stored flow is rounded to one place here although the shown value
                            ' keeps two.
                            Flow = Math.Round(Value * (1 / 0.22712470704), 1)
                            sflowdisplayed = Math.Round(Value, 2)
                    End Select
                End If
            Else
                Select Case Units
                    Case WaterFlowSetting_e.GPH
                        Flow = Math.Round(Value * (1 / 60), 1)
                        sflowdisplayed = Math.Round(Value, 1)
                    Case WaterFlowSetting_e.GPM
                        Flow = Math.Round(Value, 1)
                        sflowdisplayed = Math.Round(Value, 1)
                    Case WaterFlowSetting_e.LPM
                        Flow = Math.Round(Value * (1 / 3.785), 1)
                        sflowdisplayed = Math.Round(Value, 1)
                    Case WaterFlowSetting_e.M3PH
                        Flow = Math.Round(Value * (1 / 0.22712470704), 1)
                        sflowdisplayed = Math.Round(Value, 2)
                End Select
            End If
        End Set
    End Property
    ''' <summary>
    ''' Pads the local ID to at least two digits after the localised label, for example 7 gives
    ''' "07".
    ''' </summary>
    Overridable ReadOnly Property FormattedLocalID() As String
        Get
            Return String.Format(GenericCommManager.I18n.GetString("IMMS_STA_2203") + " {0:0#}", lid)
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> Property StationRef() As Station
        Get
            Return staRef
        End Get
        Set(ByVal Value As Station)
            ' Assigning a station reloads every field from it through the overridable
            ' SetObjectValues.
            staRef = Value
            SetObjectValues(Value)
        End Set
    End Property
    ''' <summary>
    ''' Copies station values into fields without calling the setters, so nothing is written back. A
    ''' Nothing station throws, and the handler reports it.
    ''' </summary>
    Overridable Sub SetObjectValues(ByVal sr As Station)
        Try
            scyc = sr.CycleTime
            soakt = sr.SoakTime
            wfu = sr.WaterFlowSetting
            sflow = sr.WaterFlow
            sname = sr.Name
            stsmval = sr.MasterValve
            Me.LocalID = sr.LocalID
            ' Runs after Units and Flow are copied, since it reads both.
            UpdateDisplayedFlow()
        Catch ex As Exception
            handler.HandleException(ex, True)
        End Try
    End Sub
    Overridable Property Cycle() As Integer Implements IStationSettingsProperties.Cycle
        Get
            Return scyc
        End Get
        Set(ByVal Value As Integer)
            scyc = Value
            ' Write-through happens only with an attached station; otherwise the change lives in
            ' this item alone.
            If staRef IsNot Nothing Then staRef.CycleTime = Value
        End Set
    End Property
    Overridable Property Flow() As Single Implements IStationSettingsProperties.Flow
        Get
            Return sflow
        End Get
        Set(ByVal Value As Single)
            sflow = Value
            If staRef IsNot Nothing Then staRef.WaterFlow = Value
        End Set
    End Property
    Overridable Property MasterValve() As Boolean
        Get
            Return stsmval
        End Get
        Set(ByVal Value As Boolean)
            stsmval = Value
            If staRef IsNot Nothing Then staRef.MasterValve = Value
        End Set
    End Property
    Overridable Property Name() As String Implements IStationSettingsProperties.Name
        Get
            Return sname
        End Get
        Set(ByVal Value As String)
            sname = Value
            If staRef IsNot Nothing Then
                Dim ls As String
                ' Removes "(formatted ID)" from the name, ignoring case, then trims, so a name
                ' displayed with its ID appended is saved without it.
                ls = "(" & staRef.GetFormattedLocalID & ")"
                Dim replval As String = Replace(Value, ls, "", , , CompareMethod.Text)
                staRef.Name = Trim(replval)

            End If
        End Set
    End Property
    Overridable Property Soak() As Integer Implements IStationSettingsProperties.Soak
        Get
            Return soakt
        End Get
        Set(ByVal Value As Integer)
            soakt = Value
            If staRef IsNot Nothing Then staRef.SoakTime = Value
        End Set
    End Property
    Overridable Property Units() As WaterFlowSetting_e Implements IStationSettingsProperties.Units
        Get
            Return wfu
        End Get
        Set(ByVal Value As WaterFlowSetting_e)
            wfu = Value
            If staRef IsNot Nothing Then staRef.WaterFlowSetting = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigns through StationRef so the fields load at once. The interface reference is narrowed
    ''' to Station at run time and throws for other device types.
    ''' </summary>
    Sub New(ByRef staRef As ControllerEmulation.IStationDevice)

        StationRef = staRef
    End Sub
    Sub New()

    End Sub
    ''' <summary>
    ''' Stored locally only; changing it does not write to any station.
    ''' </summary>
    Property LocalID() As Integer Implements IStationSettingsProperties.LocalID
        Get
            Return lid
        End Get
        Set(ByVal Value As Integer)
            lid = CInt(Value)
        End Set
    End Property


End Class

''' <summary>
''' Holds one row of flow totals for a site and controller, with every value kept as text.
''' </summary>
Public Class ACCFlowSummaryTotalsItem
    Sub New()
    End Sub
    Sub New(ByVal siteVal As String, ByVal ctlrVal As String, ByVal fs As GenericCommManager.mdlDeclarations.FlowSummary)
        sitename = siteVal
        controllername = ctlrVal

        ' With no summary given, all period totals keep the "<N/A>" default.
        If fs IsNot Nothing Then

            fsToday = fs.Today
            fsDayBefore = fs.YesterDay
            fsWeekCurrent = fs.ThisWeek
            fsMonthCurrent = fs.ThisMonth
            fsYearCurrent = fs.ThisYear
            fsLastWeek = fs.LastWeek
            fsMonthLast = fs.LastMonth
            fsYearLast = fs.LastYear

        End If

    End Sub

    ''' <summary>
    ''' Field initialisers run before the constructor body, so these defaults apply only where the
    ''' constructor assigns nothing.
    ''' </summary>
    Dim sitename As String = "<N/A>"
    Dim controllername As String = "<N/A>"
    Dim fsToday As String = "<N/A>"
    Dim fsDayBefore As String = "<N/A>"
    Dim fsWeekCurrent As String = "<N/A>"
    Dim fsMonthCurrent As String = "<N/A>"
    Dim fsYearCurrent As String = "<N/A>"
    Dim fsLastWeek As String = "<N/A>"
    Dim fsMonthLast As String = "<N/A>"
    Dim fsYearLast As String = "<N/A>"
End Class
End Namespace
