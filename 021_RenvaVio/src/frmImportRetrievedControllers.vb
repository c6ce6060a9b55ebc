' Shows a dialog that lists controllers holding a successful retrieval and lets the user tick
' which ones to act on. On OK it does one of two things. In import mode, each ticked controller's
' own stations, SSGs, programs, runtimes, custom manuals, sensors, flow meter and general settings
' are overwritten from its RetrievedController. In reset mode, the retrieved data is simply
' dropped. FillControllerFromRetrieved runs the readers in a fixed order because later steps look
' up stations, SSGs and programs by LocalID - 1 in lists that earlier steps have already resized.
' The mUpdateRuntimesType field carries the station-count comparison from ReadStationsFromACC to
' ReadRuntimesFromACC, and mIsForReset carries the mode from Init to the OK button. Every reader
' catches and reports its own exceptions, so a failure in one step does not stop the next.
Option Compare Text

Imports RenvaVio.Commands
Imports IMSCore.CoreFramework.mdlSharedConstants
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports IMSCore.IMMSEnums
Imports IMSCore.CoreFramework
Imports IMSCore.CoreFramework.Company
Imports IMSCore
Imports GenericCommManager
Imports RenvaVio.ImportExportVariables
Imports ControllerEmulation.SharedLib
Imports RenvaVio.MessageBox
Imports AccServerCore

Imports IMSCore.CoreFramework.mdlGenericCollectionsManager
Imports RenvaVio.mdlFiles
Imports System.Linq

Imports System.Collections.Generic


Public Class frmImportRetrievedControllers
    ''' <summary>
    ''' Shared exception reporter tagged with the form name. Every catch in the form uses it except
    ''' ReadRuntimesFromACC and Deepclone, which each build their own handler with the same name.
    ''' </summary>
    Private _exceptionHandler As New L337Toolkit.UnexpectedExceptionHandler("frmImportRetrievedControllers")
    ''' <summary>
    ''' Receives each controller that Init puts into the list view. Init never clears it, so calling
    ''' Init twice appends the second set after the first.
    ''' </summary>
    Private mListControl As New ArrayList
    ''' <summary>
    ''' Written by ReadStationsFromACC for the controller being imported and read by
    ''' ReadRuntimesFromACC for each of that controller's programs. ReadStationsFromACC does not set
    ''' it when the controller has no raw station parameters, so it keeps the value left by the
    ''' previous controller in the loop, or UpdateOnly for the first.
    ''' </summary>
    Private mUpdateRuntimesType As UpdateRuntimesType = UpdateRuntimesType.UpdateOnly
    ''' <summary>
    ''' UpdateOnly means the retrieved station count equals the current one. AddRuntimes means more
    ''' stations were retrieved, and DeleteRuntimes means fewer.
    ''' </summary>
    Private Enum UpdateRuntimesType
        UpdateOnly
        AddRuntimes
        DeleteRuntimes
    End Enum
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        mUpdateRuntimesType = UpdateRuntimesType.UpdateOnly
        ' Defaults to Cancel so that closing the window any other way reports a cancel; only
        ' btnOK_Click switches it to OK.
        Me.DialogResult = DialogResult.Cancel
        ' The "no data" placeholder stays hidden unless Init finds a non-empty input with no
        ' eligible controller.
        CtlNoDataToDisplay1.Visible = False
        CtlNoDataToDisplay1.Text = I18n.GetString("FRMI_NOCONTR_1856")
    End Sub

#Region " Public Sub  "
    Private mIsForReset As Boolean
    ''' <summary>
    ''' Adds one checked row per ACCController that has a RetrievedController and RetrieveSucceed
    ''' set, and tags the row with the controller so the OK handlers can get it back. For example,
    ''' an input of a string, a controller with RetrieveSucceed False and a good controller gives
    ''' one row and enables both selection buttons. isForReset also picks the window text and,
    ''' through mIsForReset, which action OK performs.
    ''' </summary>
    Public Sub Init(ByVal icol As ICollection, Optional ByVal isForReset As Boolean = False)
        Try
            mIsForReset = isForReset
            lvwControllers.Items.Clear()
            ' An input that is Nothing or empty skips the whole fill. In that case the placeholder
            ' is not shown and the selection buttons are not touched.
            If icol IsNot Nothing AndAlso icol.Count <> 0 Then
                Dim counter As Integer
                Dim item As ListViewItem
                For Each c As Object In icol
                    ' Anything that is not an ACCController is ignored, so mixed collections are
                    ' accepted.
                    If Not TypeOf c Is ACCController Then
                        Continue For
                    End If

                    Dim controller As ACCController = CType(c, ACCController)
                    ' Only controllers with both retrieved data and a successful retrieve are
                    ' listed. Import clears RetrieveSucceed afterwards, so an imported controller
                    ' drops out of the next Init.
                    If controller.RetrievedController Is Nothing OrElse Not controller.RetrieveSucceed Then
                        Continue For
                    End If

                    ' The first column holds the controller's full name and the sub-item holds the
                    ' site's text.
                    item = New ListViewItem(controller.FullName)
                    item.SubItems.Add(controller.Site.ToString)
                    item.Tag = controller
                    item.Checked = True
                    lvwControllers.Items.Add(item)
                    counter += 1
                    mListControl.Add(controller)
                Next

                ' counter counts only the rows actually added, so an input made entirely of
                ' skipped objects still shows the placeholder.
                If counter > 0 Then
                    btnSelectAll.Enabled = True
                    btnClearAll.Enabled = True
                Else
                    CtlNoDataToDisplay1.BringToFront()
                    CtlNoDataToDisplay1.Visible = True
                End If
            End If

            ' The window text and message are chosen even when no rows were added.
            If isForReset Then
                Me.Text = I18n.GetString("CTLR_CLEARRE_1610")
                lblMessage.Text = I18n.GetString("FRMI_THISWIL_1863")
            Else
                Me.Text = I18n.GetString("FRMI_SAVERET_1864")
                lblMessage.Text = I18n.GetString("FRMI_AREYOUS_1865")
            End If
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region

#Region " Private Functions  "
    ''' <summary>
    ''' Copies each SSG's settings from the retrieved controller into the SSG at the same index of
    ''' the current controller, then rebuilds its station membership. SSGs are paired by position,
    ''' so the retrieved SSGList must be at least as long as the current one. ReadStationsFromACC
    ''' must run first so that every station named by membership already sits in StationList.
    ''' </summary>
    Private Sub GetControllerData(ByRef controller As ACCController)
        Try
            Dim controllerData As ACCControllerRetrieved = controller.RetrievedController

            For i As Integer = 0 To controller.SSGList.Count - 1
                Dim newCtrlSSG As SSG = controller.SSGList(i)
                ' The retrieved controller is used through its ACCController view to reach its
                ' SSGList.
                Dim oldCtrlSSG As SSG = CType(controllerData, ACCController).SSGList(i)

                newCtrlSSG.Name = oldCtrlSSG.Name
                newCtrlSSG.MasterValve = oldCtrlSSG.MasterValve
                newCtrlSSG.MasterValve2 = oldCtrlSSG.MasterValve2
                ' The back-reference points at the controller being kept, not the retrieved copy.
                newCtrlSSG.Controller = controller
                newCtrlSSG.WaterFlowUnit = oldCtrlSSG.WaterFlowUnit
                newCtrlSSG.WaterFlow = oldCtrlSSG.WaterFlow
                newCtrlSSG.WaterFlowSetting = oldCtrlSSG.WaterFlowSetting
                newCtrlSSG.CycleTime = oldCtrlSSG.CycleTime
                newCtrlSSG.SoakTime = oldCtrlSSG.SoakTime
                newCtrlSSG.ProgramIndex = oldCtrlSSG.ProgramIndex
                newCtrlSSG.Deficit = oldCtrlSSG.Deficit
                newCtrlSSG.Soil = oldCtrlSSG.Soil
                newCtrlSSG.SprinklerType = oldCtrlSSG.SprinklerType
                newCtrlSSG.Sun = oldCtrlSSG.Sun
                newCtrlSSG.SlopePct = oldCtrlSSG.SlopePct
                newCtrlSSG.PrecipRate = oldCtrlSSG.PrecipRate
                newCtrlSSG.Maturity = oldCtrlSSG.Maturity
                newCtrlSSG.MaturityStartDate = oldCtrlSSG.MaturityStartDate
                newCtrlSSG.PctETAdjustment = oldCtrlSSG.PctETAdjustment

                ' Membership is emptied and rebuilt from the retrieved SSG. The rebuilt members
                ' are the current controller's own Station objects, found at index LocalID - 1;
                ' for example, a retrieved member with LocalID 5 adds controller.StationList(4).
                newCtrlSSG.Clear()
                'adding reference to stations that are already in the controller list
                For Each s As Station In oldCtrlSSG
                    ' A LocalID outside StationList throws here and only that member is skipped.
                    ' The SSG is still marked Loaded with the members that were found.
                    Try
                        Dim ctrlSta As Station = controller.StationList.Item(s.LocalID - 1)
                        If Not ctrlSta Is Nothing Then
                            newCtrlSSG.Add(ctrlSta)
                        End If
                    Catch oEx As Exception
                        'do nothing
                    End Try
                Next
                newCtrlSSG.SetDataStatus(DataStatus_e.Loaded)
            Next i
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the retrieved station count, taken from the first raw station-parameter entry, with
    ''' the current StationList.Count. It then updates, extends or trims the current list and
    ''' records which of the three cases applied for the runtime step. With no raw station
    ''' parameters nothing changes, including ControllerType.
    ''' </summary>
    Private Sub ReadStationsFromACC(ByRef controller As ACCController)
        Try
            Dim controllerData As ACCControllerRetrieved = CType(controller.RetrievedController, ACCControllerRetrieved)
            Dim structretrievedstationlist As AccCoreFramework.structStationParameters
            Dim stationCount As Integer
            Dim retrieveSubStaCount As Integer
            If controllerData.RAW_StationParameters.Count > 0 Then
                structretrievedstationlist = controllerData.RAW_StationParameters.Item(0)
                ' Retrieved has more stations. For example, with 48 retrieved and 42 current,
                ' stations 0 to 41 are updated in place, retrieveSubStaCount becomes 6, and
                ' retrieved indexes 42 to 47 become new stations. The final count of 48 then sets
                ' ACCDecoder.
                If structretrievedstationlist.Count > controller.StationList.Count Then
                    mUpdateRuntimesType = UpdateRuntimesType.AddRuntimes
                    'Add and update code goes here
                    For stationCount = 0 To controller.StationList.Count - 1
                        ' Stations are paired by position. If the retrieved StationList is shorter
                        ' than the raw count, an index throws and the outer catch ends the method
                        ' before ControllerType is updated.
                        Dim oldCtrlStation As StationACC = controllerData.StationList.Item(stationCount)
                        Dim newCtrlStation As StationACC = controller.StationList.Item(stationCount)

                        newCtrlStation.Controller = controller
                        newCtrlStation.Name = oldCtrlStation.Name
                        newCtrlStation.WaterFlowSetting = oldCtrlStation.WaterFlowSetting
                        newCtrlStation.WaterFlowUnit = oldCtrlStation.WaterFlowUnit
                        newCtrlStation.WaterFlow = oldCtrlStation.WaterFlow
                        newCtrlStation.MasterValve = oldCtrlStation.MasterValve
                        newCtrlStation.CycleTime = oldCtrlStation.CycleTime
                        newCtrlStation.SoakTime = oldCtrlStation.SoakTime
                        newCtrlStation.ActiveFlag = oldCtrlStation.ActiveFlag
                        newCtrlStation.ModifiedFlag = oldCtrlStation.ModifiedFlag
                        newCtrlStation.DecoderPowerFactor = oldCtrlStation.DecoderPowerFactor
                        newCtrlStation.MasterValve2 = oldCtrlStation.MasterValve2
                        newCtrlStation.FlowLimitPercentage = oldCtrlStation.FlowLimitPercentage
                        newCtrlStation.FlowAlarmDelay = oldCtrlStation.FlowAlarmDelay
                        newCtrlStation.FlowDesignation = oldCtrlStation.FlowDesignation

                        newCtrlStation.SetDataStatus(DataStatus_e.Loaded)

                        ' Only this branch copies the program, soil, sun and ET-adjustment fields,
                        ' and only for stations that already existed. Stations added below and the
                        ' other two branches copy just the flow and valve settings.
                        newCtrlStation.ProgramIndex = oldCtrlStation.ProgramIndex
                        newCtrlStation.Deficit = oldCtrlStation.Deficit
                        newCtrlStation.Soil = oldCtrlStation.Soil
                        newCtrlStation.SprinklerType = oldCtrlStation.SprinklerType
                        newCtrlStation.Sun = oldCtrlStation.Sun
                        newCtrlStation.SlopePct = oldCtrlStation.SlopePct
                        newCtrlStation.PrecipRate = oldCtrlStation.PrecipRate
                        newCtrlStation.Maturity = oldCtrlStation.Maturity
                        newCtrlStation.MaturityStartDate = oldCtrlStation.MaturityStartDate
                        newCtrlStation.PctETAdjustment = oldCtrlStation.PctETAdjustment
                    Next
                    retrieveSubStaCount = structretrievedstationlist.Count - controller.StationList.Count
                    Dim controllerStationCount As Integer = controller.StationList.Count
                    For stationCount = 1 To retrieveSubStaCount
                        ' stationCount + (controllerStationCount - 1) walks the retrieved stations
                        ' that lie past the old count. With 42 old stations, stationCount 1 reads
                        ' index 42.
                        Dim controllerData_stationACC As StationACC = controllerData.StationList.Item(stationCount + (controllerStationCount - 1))
                        Dim newCtrlStation As New StationACC
                        ' Bumps the site-wide station counter and then takes its new value, so
                        ' with the counter at 120 this station gets StationID 121 and the next
                        ' gets 122.
                        controller.Site.System.NextID(TableType.Station) += 1
                        newCtrlStation.StationID = controller.Site.System.NextID(TableType.Station)
                        ' LocalID is taken from the retrieved station. Later lookups use LocalID -
                        ' 1 as the index, so they find this station only when its LocalID equals
                        ' its position in the list plus one.
                        newCtrlStation.LocalID = controllerData_stationACC.LocalID
                        'for eliminate problem Object reference not set to an instance of an object
                        newCtrlStation.Controller = controller
                        newCtrlStation.Name = controllerData_stationACC.Name
                        newCtrlStation.WaterFlowSetting = controllerData_stationACC.WaterFlowSetting
                        newCtrlStation.WaterFlowUnit = controllerData_stationACC.WaterFlowUnit
                        newCtrlStation.WaterFlow = controllerData_stationACC.WaterFlow
                        newCtrlStation.MasterValve = controllerData_stationACC.MasterValve
                        newCtrlStation.CycleTime = controllerData_stationACC.CycleTime
                        newCtrlStation.SoakTime = controllerData_stationACC.SoakTime
                        newCtrlStation.ActiveFlag = controllerData_stationACC.ActiveFlag
                        newCtrlStation.ModifiedFlag = controllerData_stationACC.ModifiedFlag
                        newCtrlStation.DecoderPowerFactor = controllerData_stationACC.DecoderPowerFactor
                        newCtrlStation.MasterValve2 = controllerData_stationACC.MasterValve2
                        newCtrlStation.FlowLimitPercentage = controllerData_stationACC.FlowLimitPercentage
                        newCtrlStation.FlowAlarmDelay = controllerData_stationACC.FlowAlarmDelay
                        newCtrlStation.FlowDesignation = controllerData_stationACC.FlowDesignation
                        ' Inserted marks rows that did not exist before, unlike the Loaded status
                        ' given to updated stations.
                        newCtrlStation.SetDataStatus(DataStatus_e.Inserted)
                        controller.StationList.Add(newCtrlStation)
                    Next

                ElseIf structretrievedstationlist.Count = controller.StationList.Count Then
                    ' Counts match, so every station is overwritten in place and runtimes are
                    ' later updated one for one.
                    mUpdateRuntimesType = UpdateRuntimesType.UpdateOnly
                    For stationCount = 0 To controller.StationList.Count - 1
                        Dim controllerData_stationAcc As StationACC = controllerData.StationList.Item(stationCount)
                        Dim newctrlStation As StationACC = controller.StationList.Item(stationCount)

                        newctrlStation.Controller = controller
                        newctrlStation.Name = controllerData_stationAcc.Name
                        newctrlStation.WaterFlowSetting = controllerData_stationAcc.WaterFlowSetting
                        newctrlStation.WaterFlowUnit = controllerData_stationAcc.WaterFlowUnit
                        newctrlStation.WaterFlow = controllerData_stationAcc.WaterFlow
                        newctrlStation.MasterValve = controllerData_stationAcc.MasterValve
                        newctrlStation.CycleTime = controllerData_stationAcc.CycleTime
                        newctrlStation.SoakTime = controllerData_stationAcc.SoakTime
                        newctrlStation.ActiveFlag = controllerData_stationAcc.ActiveFlag
                        newctrlStation.ModifiedFlag = controllerData_stationAcc.ModifiedFlag
                        newctrlStation.DecoderPowerFactor = controllerData_stationAcc.DecoderPowerFactor
                        newctrlStation.MasterValve2 = controllerData_stationAcc.MasterValve2
                        newctrlStation.FlowLimitPercentage = controllerData_stationAcc.FlowLimitPercentage
                        newctrlStation.FlowAlarmDelay = controllerData_stationAcc.FlowAlarmDelay
                        newctrlStation.FlowDesignation = controllerData_stationAcc.FlowDesignation
                        newctrlStation.SetDataStatus(DataStatus_e.Loaded)
                    Next
                Else
                    ' Fewer stations were retrieved, so the first N are updated and the surplus is
                    ' removed from the end. For example, with 48 current and 42 retrieved, 6
                    ' stations are removed.
                    mUpdateRuntimesType = UpdateRuntimesType.DeleteRuntimes
                    retrieveSubStaCount = controller.StationList.Count - structretrievedstationlist.Count
                    For stationCount = 0 To structretrievedstationlist.Count - 1
                        'Update code goes here
                        Dim controllerData_stationACC As StationACC = controllerData.StationList.Item(stationCount)
                        Dim newCtrlStation As StationACC = controller.StationList.Item(stationCount)

                        newCtrlStation.Controller = controller
                        newCtrlStation.Name = controllerData_stationACC.Name
                        newCtrlStation.WaterFlowSetting = controllerData_stationACC.WaterFlowSetting
                        newCtrlStation.WaterFlowUnit = controllerData_stationACC.WaterFlowUnit
                        newCtrlStation.WaterFlow = controllerData_stationACC.WaterFlow
                        newCtrlStation.MasterValve = controllerData_stationACC.MasterValve
                        newCtrlStation.CycleTime = controllerData_stationACC.CycleTime
                        newCtrlStation.SoakTime = controllerData_stationACC.SoakTime
                        newCtrlStation.ActiveFlag = controllerData_stationACC.ActiveFlag
                        newCtrlStation.ModifiedFlag = controllerData_stationACC.ModifiedFlag
                        newCtrlStation.DecoderPowerFactor = controllerData_stationACC.DecoderPowerFactor
                        newCtrlStation.MasterValve2 = controllerData_stationACC.MasterValve2
                        newCtrlStation.FlowLimitPercentage = controllerData_stationACC.FlowLimitPercentage
                        newCtrlStation.FlowAlarmDelay = controllerData_stationACC.FlowAlarmDelay
                        newCtrlStation.FlowDesignation = controllerData_stationACC.FlowDesignation
                        newCtrlStation.SetDataStatus(DataStatus_e.Loaded)
                    Next

                    For i As Integer = 1 To retrieveSubStaCount
                        ' The last index is recomputed on every pass, so each removal takes the
                        ' current tail and the loop trims exactly retrieveSubStaCount items.
                        Dim stacount As Integer = controller.StationList.Count - 1
                        Dim controllerStationData As StationACC = CType(controller.StationList.Item(stacount), StationACC)
                        controller.StationList.Remove(controllerStationData)
                    Next
                End If
                ' The type follows the final station count: more than 42 gives ACCDecoder,
                ' and 42 or fewer gives ACC.
                If controller.StationList.Count > 42 Then
                    controller.ControllerType = ControllerType_e.ACCDecoder
                Else
                    controller.ControllerType = ControllerType_e.ACC
                End If

            End If
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Brings one program's station and SSG runtimes in line with the retrieved program, using the
    ''' mode set by ReadStationsFromACC. Each runtime is pointed at the current controller's station
    ''' or SSG found by the retrieved runtime's LocalID - 1, so programs never refer to retrieved
    ''' objects. Runtimes are paired by position.
    ''' </summary>
    Private Sub ReadRuntimesFromACC(ByRef program1 As ACCProgram, ByRef controllerData_Prog1 As ACCProgram, ByRef controller As ACCController)
        Try
            Select Case mUpdateRuntimesType
                ' Iterates the retrieved counts, so program1 must already hold at least as many
                ' runtimes and SSG runtimes. A shorter list throws and the catch stops the rest of
                ' this program's runtimes.
                Case UpdateRuntimesType.UpdateOnly
                    For cnt As Integer = 0 To controllerData_Prog1.Runtimes.Count - 1
                        With program1.Runtimes.Item(cnt)
                            .StationDevice = CType(controller.StationList.Item(controllerData_Prog1.Runtimes(cnt).StationDevice.LocalID - 1), Station)
                            .Program = program1
                            .Duration = controllerData_Prog1.Runtimes(cnt).Duration
                            .ProgramIndex = controllerData_Prog1.ProgramIndex
                            .SetDS(DataStatus_e.Loaded)
                        End With
                    Next

                    For cnt As Integer = 0 To controllerData_Prog1.RuntimesSSGs.Count - 1
                        With program1.RuntimesSSGs(cnt)
                            .StationDevice = CType(controller.SSGList.Item(controllerData_Prog1.RuntimesSSGs(cnt).StationDevice.LocalID - 1), SSG)
                            .Program = program1
                            .Duration = controllerData_Prog1.RuntimesSSGs(cnt).Duration
                            .ProgramIndex = controllerData_Prog1.ProgramIndex
                            .SetDS(DataStatus_e.Loaded)
                        End With
                    Next
                Case UpdateRuntimesType.AddRuntimes
                    Dim difference As Integer
                    ' The difference is taken before anything is added. For example, with 48
                    ' retrieved and 42 existing runtimes, the first loop updates 0 to 41 and the
                    ' second loop creates runtimes from retrieved indexes 42 to 47, since
                    ' loopvalue is 41 and j runs from 1 to 6.
                    difference = controllerData_Prog1.Runtimes.Count - program1.Runtimes.Count
                    For cnt As Integer = 0 To program1.Runtimes.Count - 1
                        Dim rt1 As RuntimeBase = program1.Runtimes(cnt)

                        rt1.StationDevice = CType(controller.StationList.Item(controllerData_Prog1.Runtimes(cnt).StationDevice.LocalID - 1), Station)
                        rt1.Program = program1
                        rt1.Duration = controllerData_Prog1.Runtimes(cnt).Duration
                        rt1.ProgramIndex = controllerData_Prog1.ProgramIndex
                        rt1.SetDS(DataStatus_e.Loaded)
                    Next

                    ' In this branch SSG runtimes are walked by the program's own count, while the
                    ' other branches walk the retrieved count.
                    For cnt As Integer = 0 To program1.RuntimesSSGs.Count - 1
                        With program1.RuntimesSSGs(cnt)
                            .StationDevice = CType(controller.SSGList.Item(controllerData_Prog1.RuntimesSSGs(cnt).StationDevice.LocalID - 1), SSG)
                            .Program = program1
                            .Duration = controllerData_Prog1.RuntimesSSGs(cnt).Duration
                            .ProgramIndex = controllerData_Prog1.ProgramIndex
                            .SetDS(DataStatus_e.Loaded)
                        End With
                    Next
                    Dim loopvalue As Integer = program1.Runtimes.Count - 1
                    For j As Integer = 1 To difference
                        'additional station may be retrieved so create a new runtime and attach it if difference found
                        Dim rt2 As New RuntimeBase

                        Dim i As Integer = loopvalue + j

                        rt2.StationDevice = CType(controller.StationList.Item(controllerData_Prog1.Runtimes(i).StationDevice.LocalID - 1), Station)
                        rt2.Program = program1
                        rt2.Duration = controllerData_Prog1.Runtimes(i).Duration
                        rt2.ProgramIndex = controllerData_Prog1.ProgramIndex
                        ' New runtime IDs come from the site's RuntimeSta counter in the same
                        ' increment-then-read way as new StationIDs.
                        controller.Site.System.NextID(TableType.RuntimeSta) += 1
                        rt2.ID = controller.Site.System.NextID(TableType.RuntimeSta)
                        rt2.SetDS(DataStatus_e.Inserted)
                        ' Appended runtimes keep the retrieved order, so their positions stay
                        ' paired with the retrieved list on later imports.
                        program1.Runtimes.Add(rt2)
                    Next

                Case UpdateRuntimesType.DeleteRuntimes
                    Dim difference As Integer
                    For cnt As Integer = 0 To controllerData_Prog1.Runtimes.Count - 1
                        'remove runtime if less runtime retrieved than exists
                        With program1.Runtimes.Item(cnt)
                            .StationDevice = CType(controller.StationList.Item(controllerData_Prog1.Runtimes(cnt).StationDevice.LocalID - 1), Station)
                            .Program = program1
                            .Duration = controllerData_Prog1.Runtimes(cnt).Duration
                            .ProgramIndex = controllerData_Prog1.ProgramIndex
                            .SetDS(DataStatus_e.Loaded)
                        End With
                    Next

                    For cnt As Integer = 0 To controllerData_Prog1.RuntimesSSGs.Count - 1
                        With program1.RuntimesSSGs(cnt)
                            .StationDevice = CType(controller.SSGList.Item(controllerData_Prog1.RuntimesSSGs(cnt).StationDevice.LocalID - 1), SSG)
                            .Program = program1
                            .Duration = controllerData_Prog1.RuntimesSSGs(cnt).Duration
                            .ProgramIndex = controllerData_Prog1.ProgramIndex
                            .SetDS(DataStatus_e.Loaded)
                        End With
                    Next

                    ' Computed after the updates. For example, 48 existing and 42 retrieved
                    ' runtimes gives 6, and the last 6 are removed one tail item at a time. A
                    ' result of zero or less removes nothing.
                    difference = program1.Runtimes.Count - controllerData_Prog1.Runtimes.Count
                    For i As Integer = 1 To difference
                        Dim runtimeCount As Integer = program1.Runtimes.Count
                        Dim rt3 As RuntimeBase = program1.Runtimes(runtimeCount - 1)
                        program1.Runtimes.Remove(rt3)
                    Next
            End Select
        Catch ex As Exception
            ' Reports through a new handler created with the same form name rather than the shared
            ' field.
            Dim leh As New L337Toolkit.UnexpectedExceptionHandler("frmImportRetrievedControllers")
            leh.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' read custom manuals acc data
    ''' </summary>
    ''' <param name="controller"></param>
    Private Sub ReadCustomManualsFromACC(ByRef controller As ACCController)
        ' Custom manuals and their events are paired by index with the retrieved ones, so the
        ' retrieved lists must be at least as long as the current lists.
        Try
            Dim controllerData As ACCControllerRetrieved = controller.RetrievedController
            If controllerData Is Nothing Then Exit Sub
            For i As Integer = 0 To controller.CustomManualList.Count - 1
                Dim cusCtrlCM As CustomManual = controller.CustomManualList(i)
                Dim ctrlDataCM As CustomManual = controllerData.CustomManualList(i)
                ' LocalID is renumbered from the position instead of copied, so the manual at
                ' index 0 gets LocalID 1 whatever the retrieved value was.
                cusCtrlCM.LocalID = i + 1
                cusCtrlCM.Name = ctrlDataCM.Name
                cusCtrlCM.UseStationCycleAndSoak = ctrlDataCM.UseStationCycleAndSoak
                cusCtrlCM.Controller = controller

                For j As Integer = 0 To cusCtrlCM.CustomManualEvents.Count - 1
                    Dim cusCtrlCME As CustomManualEvent = cusCtrlCM.CustomManualEvents(j)
                    Dim ctrlDataCME As CustomManualEvent = ctrlDataCM.CustomManualEvents(j)

                    cusCtrlCME.CustomManual = cusCtrlCM
                    cusCtrlCME.Runtime = ctrlDataCME.Runtime
                    cusCtrlCME.LocalID = ctrlDataCME.LocalID
                    ' An event's device is resolved by its type, either against StationList or
                    ' SSGList at LocalID - 1. When the retrieved event has no device, or one of
                    ' another type, the current event's device is left as it was.
                    If Not ctrlDataCME.StationDevice Is Nothing Then
                        If TypeOf ctrlDataCME.StationDevice Is Station Then
                            cusCtrlCME.StationDevice = CType(controller.StationList.Item(ctrlDataCME.StationDevice.LocalID - 1), Station)
                        ElseIf TypeOf ctrlDataCME.StationDevice Is SSG Then
                            cusCtrlCME.StationDevice = CType(controller.SSGList.Item(ctrlDataCME.StationDevice.LocalID - 1), IMSCore.CoreFramework.SSG)
                        End If
                    End If
                    cusCtrlCME.SetDataStatus(DataStatus_e.Loaded)
                Next
                cusCtrlCM.SetDataStatus(DataStatus_e.Loaded)
            Next
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only when the ET feature is enabled. It does nothing unless the controller has an
    ''' ETSource; the three thresholds are copied only when the controller is itself the ET source,
    ''' but the programs are refreshed for ET in either case.
    ''' </summary>
    Private Sub ReadETSourceForCtrl(ByRef controller As ACCController)
        Try
            Dim controllerData As ACCControllerRetrieved = controller.RetrievedController
            If controllerData Is Nothing Then Exit Sub
            If Not controller.ETSource Is Nothing Then
                If controller.IsETSource Then
                    controller.Rainthreshold = CDbl(controllerData.RAW_ETUsage.RainThreshold)
                    controller.Tempthreshold = CDbl(controllerData.RAW_ETUsage.TempThreshold)
                    controller.Windthreshold = CDbl(controllerData.RAW_ETUsage.WindThreshold)
                End If
                ControllerBase.UpdateControllerProgramsForET(controller)
            End If
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sensors are paired by index. When either side is Nothing at an index, that sensor is skipped
    ''' entirely and keeps its old data and status.
    ''' </summary>
    Private Sub ReadSensorsFromACC(ByRef controller As ACCController)
        Try
            Dim controllerData As ACCControllerRetrieved = controller.RetrievedController
            If controllerData Is Nothing Then Exit Sub
            Dim oldSensorData As SensorACC
            Dim newSensorData As SensorACC
            For i As Integer = 0 To controller.Sensors.Count - 1
                newSensorData = CType(controller.Sensors.Item(i), SensorACC)
                oldSensorData = CType(controllerData.Sensors.Item(i), SensorACC)
                If newSensorData Is Nothing Then Continue For
                If oldSensorData Is Nothing Then Continue For
                newSensorData.Address = oldSensorData.Address
                newSensorData.AssignedToMasterModule = oldSensorData.AssignedToMasterModule
                newSensorData.Controller = controller
                newSensorData.DOM_ID = oldSensorData.DOM_ID
                newSensorData.IsClickType = oldSensorData.IsClickType
                newSensorData.IsFilterOn = oldSensorData.IsFilterOn
                newSensorData.IsFor20MALoop = oldSensorData.IsFor20MALoop
                newSensorData.IsPortA = oldSensorData.IsPortA
                newSensorData.SensorLocation = oldSensorData.SensorLocation
                newSensorData.SensorName = oldSensorData.SensorName
                newSensorData.SensorNumber = oldSensorData.SensorNumber
                newSensorData.SensorResponse = oldSensorData.SensorResponse
                newSensorData.SensorShutdownTime = oldSensorData.SensorShutdownTime
                newSensorData.SensorTriggerDelay = oldSensorData.SensorTriggerDelay
                newSensorData.SensorType = oldSensorData.SensorType
                Dim newSensorResponse As ACCSensorResponse
                ' The j-th sensor response is linked to the j-th program of the current controller
                ' and takes its values from the j-th retrieved response. A sensor with more
                ' responses than programs throws, and the catch ends the remaining sensors.
                For j As Integer = 0 To newSensorData.SensorResponses.Count - 1
                    newSensorResponse = newSensorData.SensorResponses.Item(j)
                    newSensorResponse.Program = CType(controller.ProgramsList.Item(j), ACCProgram)
                    newSensorResponse.ControllerResponse = oldSensorData.SensorResponses.Item(j).ControllerResponse
                    newSensorResponse.LocalID = oldSensorData.SensorResponses.Item(j).LocalID
                    newSensorResponse.ProgramResponse = oldSensorData.SensorResponses.Item(j).ProgramResponse
                    newSensorResponse.SensorInput = oldSensorData.SensorResponses.Item(j).SensorInput
                    newSensorResponse.SiteResponse = oldSensorData.SensorResponses.Item(j).SiteResponse
                    newSensorResponse.SetDataStatus(DataStatus_e.Loaded)
                Next
                newSensorData.SetDataStatus(DataStatus_e.Loaded)
            Next
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Copies controller-wide settings. Contact lines come only from the first raw contact entry
    ''' when one exists, and PMV settings are copied only when raw PMV data was retrieved. The
    ''' season adjust, smart-stack, mode and retrieval time values are always overwritten.
    ''' </summary>
    Private Sub GetGeneralDataFromACC(ByRef controller As ACCController)
        Try
            Dim controllerData As ACCControllerRetrieved = controller.RetrievedController
            If controllerData Is Nothing Then Exit Sub
            controller.SeasonAdjust = controllerData.SeasonAdjust

            If controllerData.RAW_ContactInfo.Count > 0 Then
                Dim ctrlContactInfo As AccCoreFramework.structContactInformation = controllerData.RAW_ContactInfo.Item(0)
                controller.ContactInfo(0) = ctrlContactInfo.Line1
                controller.ContactInfo(1) = ctrlContactInfo.Line2
                controller.ContactInfo(2) = ctrlContactInfo.Line3
                controller.ContactInfo(3) = ctrlContactInfo.Line4
            End If

            If controllerData.RAW_PMVOperation.Count > 0 Then
                controller.PMV1LocationType = controllerData.PMV1LocationType
                controller.PMV1SettingType = controllerData.PMV1SettingType
                controller.PMV2LocationType = controllerData.PMV2LocationType
                controller.PMV2SettingType = controllerData.PMV2SettingType
            End If

            controller.SmartStackProgrammableStations = controllerData.SmartStackProgrammableStations
            controller.SmartstackSSGMode = controllerData.SmartstackSSGMode
            controller.ControllerMode = controllerData.ControllerMode
            controller.RetrievalTime = controllerData.RetrievalTime
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub GetFlowMeterData(ByRef controller As ACCController)

        Try
            Dim controllerData As ACCControllerRetrieved = controller.RetrievedController
            ' The current meter's ID is saved before replacement and restored afterwards, so the
            ' replacement meter keeps the existing meter's ID rather than the retrieved one.
            Dim id As Integer = controller.FlowMeter.ID
            ' The meter object is replaced by the result of the retrieved meter's Clone and
            ' re-pointed at this controller. If there is no retrieved controller, this line
            ' throws, the catch reports it, and the meter is left unchanged.
            controller.FlowMeter = CType(controllerData.FlowMeter.Clone, FlowMeter)
            controller.FlowMeter.Controller = controller
            controller.FlowMeter.ID = id
            controller.FlowMeter.SetDataStatus(DataStatus_e.Loaded)

        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Nothing changes unless raw FCP program data was retrieved.
    ''' </summary>
    Private Sub ReadProgramsFromACC(ByRef controller As ACCController)
        Try
            Dim controllerData As ACCControllerRetrieved = controller.RetrievedController
            If controllerData Is Nothing Then Exit Sub
            If controllerData.RAW_FCPPrograms.Count = 0 Then Exit Sub

            Dim controllerDataProgram As ACCProgram
            Dim newCtrlProgram As ACCProgram
            For Each p As ACCProgram In controllerData.ProgramsList
                controllerDataProgram = p
                ' The current program is found by the retrieved ProgramIndex rather than by
                ' position, so ProgramIndex 3 updates ProgramsList(2).
                newCtrlProgram = CType(controller.ProgramsList.Item(controllerDataProgram.ProgramIndex - 1), ACCProgram)

                ' The schedule object is replaced by the result of the retrieved schedule's Clone,
                ' and its Program link is moved to the current program.
                newCtrlProgram.ProgramSchedule = CType(controllerDataProgram.ProgramSchedule.Clone, Schedule)
                newCtrlProgram.ProgramSchedule.Program = newCtrlProgram
                newCtrlProgram.FirstDate = controllerDataProgram.FirstDate
                For Each st As ControllerEmulation.StartTime In controllerDataProgram.ProgramStartTimes
                    ' Start times are matched by LocalID - 1 in the current program's start-time
                    ' list; only their time and parent are updated.
                    Dim newStartTime As StartTimeIMMS = CType(newCtrlProgram.ProgramStartTimes.Item(st.LocalID - 1), StartTimeIMMS)
                    newStartTime.StartTime = st.StartTime
                    newStartTime.ParentProgram = newCtrlProgram
                    newStartTime.SetDataStatus(DataStatus_e.Loaded)
                Next
                newCtrlProgram.StationDelay = controllerDataProgram.StationDelay
                newCtrlProgram.ProgramName = controllerDataProgram.ProgramName
                newCtrlProgram.SeasonAdjust = controllerDataProgram.SeasonAdjust
                newCtrlProgram.SeasonAdjustMode = controllerDataProgram.SeasonAdjustMode
                newCtrlProgram.ProgramStackOverlapSetting = controllerDataProgram.ProgramStackOverlapSetting
                newCtrlProgram.Controller = controller

                ' A failure while copying the non-water window is reported here, so this program's
                ' runtimes and status are still processed.
                Try
                    Dim newNWW As NonWaterWindowACC = newCtrlProgram.NonWaterWindowACC
                    Dim oldNWW As NonWaterWindowACC = controllerDataProgram.NonWaterWindowACC

                    newNWW.StartTime = oldNWW.StartTime
                    newNWW.EndTime = oldNWW.EndTime
                    newNWW.InUse = oldNWW.InUse
                    newNWW.Note = oldNWW.Note
                    newNWW.RepeatType = oldNWW.RepeatType
                    newNWW.Program = newCtrlProgram
                    newNWW.SetDataStatus(DataStatus_e.Loaded)
                Catch ex As Exception
                    Me._exceptionHandler.HandleException(ex, True)
                End Try

                ' Runtimes are synced last, after the stations were resized by
                ' ReadStationsFromACC, which also chose the mode that this call uses.
                ReadRuntimesFromACC(newCtrlProgram, controllerDataProgram, controller)


                newCtrlProgram.SetDS(DataStatus_e.Loaded)
            Next
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the readers with IsLoading and IsInitializing raised for the whole fill. The order
    ''' matters: stations are resized before SSG membership, runtimes and custom-manual events look
    ''' stations up by index, and the station step sets the runtime mode that the program step uses.
    ''' </summary>
    Private Sub FillControllerFromRetrieved(ByRef controller As ACCController)
        Try
            LoadStatusManager.IsLoading = True
            controller.IsInitializing = True
            GetGeneralDataFromACC(controller)
            GetFlowMeterData(controller)
            ReadStationsFromACC(controller)
            GetControllerData(controller)
            ReadProgramsFromACC(controller)
            ReadCustomManualsFromACC(controller)
            ReadSensorsFromACC(controller)
            If mdlApplicationFeatures.ApplicationFeaturesManager.ETEnabled Then
                ReadETSourceForCtrl(controller)
            End If
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        Finally
            ' The finally block always marks the site system and the controller Loaded and lowers
            ' both flags, even when a reader threw. Its own catch keeps a failure here from
            ' escaping the fill.
            Try
                controller.Site.System.DataStatus = DataStatus_e.Loaded
                controller.SetDataStatus(DataStatus_e.Loaded)
                controller.IsInitializing = False
                LoadStatusManager.IsLoading = False

            Catch ex As Exception
                Me._exceptionHandler.HandleException(ex, True)
            End Try
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK is set before the work runs, so the caller sees OK even if an import or reset step
        ' reported an error.
        Me.DialogResult = DialogResult.OK

        ' mIsForReset comes from Init and picks between overwriting the controllers and discarding
        ' their retrieved data.
        If Not mIsForReset Then
            ImportRetrievedControllers()
        Else
            ResetRetrievedControllers()
        End If

        Me.Close()
    End Sub

    Private Sub ImportRetrievedControllers()
        Try
            If lvwControllers.Items.Count <= 0 Then Exit Sub
            ' Cancel is disabled while controllers are processed and re-enabled both on normal
            ' exit and in the catch.
            btnCancel.Enabled = False
            For Each i As ListViewItem In lvwControllers.Items
                If i.Checked Then
                    ' Rows are processed only when checked and tagged with an ACCController that
                    ' still holds retrieved data; other rows are skipped silently.
                    If i.Tag Is Nothing Then Continue For
                    If Not TypeOf i.Tag Is ACCController Then Continue For
                    Dim ctrl As ACCController = CType(i.Tag, ACCController)
                    If ctrl.RetrievedController Is Nothing Then Continue For
                    Dim copyCtrl As ACCController = New ACCControllerRetrieved(CType(ctrl.RetrievedController, ACCControllerRetrieved).ControllerType)
                    FillControllerFromRetrieved(ctrl)
                    ' RetrieveSucceed is cleared after the fill, so Init will not list this
                    ' controller again until a new retrieve succeeds.
                    ctrl.RetrieveSucceed = False
                    ACCController.ResetSyncFlags(ctrl)


                    copyCtrl.Emulator = New ControllerEmulation.Emulator(copyCtrl)
                    copyCtrl.EmulationReactor = ctrl.EmulationReactor
                    ctrl = copyCtrl
                End If
            Next
            btnCancel.Enabled = True
        Catch ex As Exception
            btnCancel.Enabled = True
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
    ''' <summary>
    ''' Produces a separate object graph by writing obj to an in-memory binary stream and reading it
    ''' back, so every object in the graph must be serializable. If either step throws, the error is
    ''' reported and the function returns Nothing.
    ''' </summary>
    Public Function Deepclone(ByVal obj As Object)
        Dim ms As New MemoryStream
        Dim bf As New BinaryFormatter
        Dim obj2 As Object
        Try
            bf.Serialize(ms, obj)
            ' The stream is rewound to the start because Serialize leaves the position at the end,
            ' and Deserialize reads from the current position.
            ms.Position = 0
            obj2 = bf.Deserialize(ms)
            Return obj2
        Catch ex As Exception
            Dim excep As New L337Toolkit.UnexpectedExceptionHandler("frmImportRetrievedControllers")
            excep.HandleException(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' delete retrieved stations
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetRetrievedControllers()
        ' For each checked row, the controller's retrieved data is discarded and RetrieveSucceed
        ' is cleared. The controller's own stations, programs and settings are not touched.
        Try
            If lvwControllers.Items.Count <= 0 Then Exit Sub
            btnCancel.Enabled = False

            For Each i As ListViewItem In lvwControllers.Items
                If i.Checked Then
                    If i.Tag Is Nothing Then Continue For
                    If Not TypeOf i.Tag Is ACCController Then Continue For
                    Dim ctrl As ACCController = CType(i.Tag, ACCController)
                    ' With RetrievedController set to Nothing and RetrieveSucceed cleared, a later
                    ' Init no longer lists this controller.
                    ctrl.RetrievedController = Nothing
                    ctrl.RetrieveSucceed = False
                End If
            Next
            btnCancel.Enabled = True
        Catch ex As Exception
            btnCancel.Enabled = True
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Leaves every controller untouched, because the import and reset paths run only from the
        ' OK button.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks every row. Checks only take effect when OK is pressed.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Try
            If lvwControllers.Items.Count <= 0 Then Exit Sub
            For Each i As ListViewItem In lvwControllers.Items
                i.Checked = True
            Next
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecks every row. If OK is pressed with nothing checked, the dialog closes with OK and no
    ''' controller is changed.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Try
            If lvwControllers.Items.Count <= 0 Then Exit Sub
            For Each i As ListViewItem In lvwControllers.Items
                i.Checked = False
            Next
        Catch ex As Exception
            Me._exceptionHandler.HandleException(ex, True)
        End Try
    End Sub
#End Region
End Class
