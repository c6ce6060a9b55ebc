' Manages the controller's type, its station count and its ET source list for the settings
' control. Changing the type to ACC or ACC decoder converts the controller in place: stations are
' added or trimmed and the address is kept. Other types are passed to the host through the
' ModifyController event. Stations are always added or removed at the end of StationList, and
' their SSG membership, custom manual events and program runtimes are cleaned or created with
' them. oldControllerType is captured on MouseDown and restored when a conversion is declined, and
' bPopulatingComponent stops HandleCboType while the combo is filled from code. Option Compare
' Text makes the string equality tests below, which match combo text against localized labels and
' controller names, case-insensitive.
Option Compare Text

Imports L337Toolkit
Imports ControllerEmulation
Imports ControllerEmulation.SharedLib
Imports IMSCore
Imports IMSCore.CoreFramework
Imports IMSCore.IMMSEnums
Imports GenericCommManager
Imports GenericCommManager.mdlDeclarations
Imports GenericCommManager.mdlApplicationFeatures

Partial Public Class ctlControllerSettings
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Every Catch block in this part sends its exception here, always with True as the second
    ''' argument.
    ''' </summary>
    Private controllerUnexpectedExceptionHandler As UnexpectedExceptionHandler
    ''' <summary>
    ''' Text of the type combo captured on MouseDown, before the user commits a new choice; it is
    ''' written back to cboType.Text when a conversion prompt is answered No.
    ''' </summary>
    Private oldControllerType As String
    ''' <summary>
    ''' Set True only for the duration of the CallForRefreshGUI call in the auto-correct handler.
    ''' </summary>
    Private bUpdatingController As Boolean
    ''' <summary>
    ''' While True, HandleCboType returns before acting, so filling the combo from code never starts
    ''' a type conversion.
    ''' </summary>
    Private bPopulatingComponent As Boolean

    ''' <summary>
    ''' Builds a comm-check CommAction for the current controller and runs it through the system's
    ''' comm manager. ExecuteCommCommand takes no argument, so the command reaches it through
    ''' ActiveCommand, which is why that property is assigned first.
    ''' </summary>
    Private Sub HandleBtnCommCheck(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommCheck.Click

        Try

            'Exit if we don't have a controller object
            If Controller Is Nothing Then
                Exit Sub
            End If

            'Exit if we are not dealing with real controller
            If (TypeOf Controller Is BController) Then
                Exit Sub
            End If

            'Check for specific user's rights 
            If ApplicationFeaturesManager.UserType = EnumUserType.VIEW_ONLY Then
                MessageBox.Show(I18n.GetString("GUIS_USERDOE_1111"), I18n.GetString("GUIS_USERPER_1112"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            Dim currentCommand As New CommAction
            currentCommand.SwitchToHomeScreen = False
            currentCommand.DevRef = Controller
            currentCommand.DevType = DeviceType_e.ACC
            currentCommand.Action = CommActionType_e.CommCheck

            ' Port settings are looked up from the controller's site rather than stored on the
            ' command beforehand.
            currentCommand.PortSettings = IMMSTools.GetACCSitePortSettings(Controller)

            Controller.Site.System.ComMGR.ActiveCommand = currentCommand

            Controller.Site.System.ComMGR.ExecuteCommCommand()

        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the last stationsToRemove stations from the end of StationList, highest index first.
    ''' Example: with 10 stations and 3 to remove, trimIndex is 7, the loop visits indices 9, 8 and
    ''' 7, and indices 0 to 6 remain. It returns False without removing anything if the list is
    ''' empty or if the request would go below MinStationCount.
    ''' </summary>
    Private Function RemoveStations(ByRef controlRef As ControllerBase, ByVal stationsToRemove As Short, ByVal systemRef As IMMSSystem) As Boolean
        Dim index As Integer
        Dim trimIndex As Integer
        Dim numStations As Integer
        Dim item As Station
        Dim manual As CustomManual
        Dim evnt As CustomManualEvent
        Dim frg As SSG
        Dim frg_stn As Station

        Try
            If controlRef.StationList.Count = 0 Then
                Return False
            End If

            numStations = controlRef.StationList.Count

            ' trimIndex is both the count left afterwards and the lowest index removed.
            trimIndex = controlRef.StationList.Count - stationsToRemove

            ' The whole request is refused rather than partly done. For example, with 10 stations,
            ' MinStationCount 4 and 8 to remove, trimIndex is 2, so no station is removed.
            If trimIndex < controlRef.MinStationCount Then
                Return False
            End If

            ' Walking backwards means each Remove only shifts items already visited, so the
            ' indices still to visit stay valid.
            For index = controlRef.StationList.Count - 1 To trimIndex Step -1
                item = controlRef.StationList.Item(index)

                'Remove station from SSG's & CustomManual's StationDevices
                If (TypeOf controlRef Is ACCController) Then
                    For Each frg In CType(controlRef, ACCController).SSGList
                        ' The station is matched inside each SSG by StationID, not by reference.
                        frg_stn = frg.GetStationMemberByStaID(item.StationID)
                        If (frg_stn IsNot Nothing) Then
                            frg.Remove(frg_stn)
                        End If
                    Next
                    For Each manual In CType(controlRef, ACCController).CustomManualList
                        For Each evnt In manual.CustomManualEvents
                            If evnt.StationDevice IsNot Nothing Then
                                ' Events aimed at an SSG are left as they are; the group itself
                                ' already lost the station above.
                                If (TypeOf evnt.StationDevice Is SSG) Then
                                    Continue For
                                End If
                                If (TypeOf evnt.StationDevice Is Station) AndAlso (CType(evnt.StationDevice, Station).StationID = item.StationID) Then
                                    ' The event is kept but loses its device and runtime, so it no
                                    ' longer points at a removed station.
                                    evnt.StationDevice = Nothing
                                    evnt.Runtime = 0
                                End If
                            End If
                        Next
                    Next
                End If

                'Remove Station Runtimes from available service programs
                RemoveStationRuntimes(item, controlRef)

                controlRef.StationList.Remove(item)
            Next

        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Function

    ''' <summary>
    ''' For each program, inspects only its final runtime and drops it if it belongs to the removed
    ''' station. This fits RemoveStations, which takes stations off the tail one at a time. A
    ''' program with an empty Runtimes list gives index -1, which throws; the exception goes to the
    ''' handler and the remaining programs are not visited.
    ''' </summary>
    Private Sub RemoveStationRuntimes(ByVal removedStation As Station, ByVal controlRef As ControllerBase)
        Try
            For Each item As ProgramBase In controlRef.ProgramsList
                Dim lastStationRuntime As RuntimeBase = item.Runtimes(item.Runtimes.Count - 1)

                If lastStationRuntime.StationDevice IsNot Nothing AndAlso lastStationRuntime.StationDevice.StationID = removedStation.StationID Then
                    item.Runtimes.Remove(lastStationRuntime)
                End If
            Next
        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Appends stationsToAdd new stations, numbered on from the current count. Example: with 8
    ''' stations and 3 to add, the counter runs 9, 10 and 11. That gives the names suffixed 09, 10
    ''' and 11, the SafeNames "STATION 09" to "STATION 11" and LocalIDs 9 to 11. ACC controllers get
    ''' StationACC objects and all others plain Station.
    ''' </summary>
    Private Sub AddStations(ByVal controllerReference As ControllerBase, ByVal stationsToAdd As Integer, ByVal systemRef As IMMSSystem, ByVal flowMeasureType As WaterFlowSetting_e)
        Dim stnrt As Station
        Dim index As Integer
        Dim programStationCounter As Integer

        Try
            If controllerReference Is Nothing Then
                Exit Sub
            End If

            If stationsToAdd <= 0 Then
                Exit Sub
            End If

            ' The counter is 1-based, so it is always one above the current count.
            programStationCounter = controllerReference.StationList.Count + 1

            For index = 1 To stationsToAdd

                If TypeOf controllerReference Is ACCController Then
                    stnrt = New StationACC
                Else
                    stnrt = New Station
                End If

                stnrt.Controller = controllerReference 'Set the parent controller for this station
                ' Each station takes the system's next Station ID, and the increment further down
                ' advances it, so every new station uses up one ID.
                stnrt.StationID = systemRef.NextID(TableType.Station) 'Assign the next station id

                ' Below 100 the suffix is two digits (9 becomes "09") under one resource key; from
                ' 100 up it is three digits ("100") under another key. SafeName always uses the
                ' fixed "STATION " prefix with the same digits.
                If programStationCounter < 100 Then
                    Dim newStationName As String = I18n.GetString("SYST_STATION_2201") + " " + Format(programStationCounter, "00")
                    stnrt.Name = newStationName
                    stnrt.SafeName = "STATION " & Format(programStationCounter, "00")
                Else
                    stnrt.Name = I18n.GetString("FRMA_STATION_871") + " " + Format(programStationCounter, "000")
                    stnrt.SafeName = "STATION " & Format(programStationCounter, "000")
                End If

                stnrt.WaterFlowSetting = flowMeasureType
                systemRef.NextID(TableType.Station) += 1
                stnrt.LocalID = CShort(programStationCounter)

                ' Marks the station as a new item in its data status.
                stnrt.DataStatus = DataStatus_e.NewItem

                controllerReference.StationList.Add(stnrt)  'Adds the station 

                programStationCounter += 1

            Next

        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' ACC overload: adds the stations, then gives each station that lacks one a service-program
    ''' runtime, then repopulates the control. How many stations lack a runtime is taken from the
    ''' runtime count of ProgramsList(0).
    ''' </summary>
    Private Sub AddStations(ByVal controllerReference As ACCController, ByVal stationsToAdd As Integer)
        Dim index As Integer
        Dim newStationIndex As Integer
        Dim curStn As Station

        Try
            If controllerReference Is Nothing Then
                Exit Sub
            End If
            If Not (TypeOf controllerReference Is ACCController) Then
                Exit Sub
            End If

            If stationsToAdd <= 0 Then
                Exit Sub
            End If

            'Add new stations
            AddStations(controllerReference, stationsToAdd, controllerReference.Site.System, controllerReference.WaterFlowUnits)

            'Add station runtime to acc controller's service program
            newStationIndex = (controllerReference.StationList.Count - controllerReference.ProgramsList(0).Runtimes.Count)
            ' Example: program 0 has 10 runtimes and there are now 13 stations, so newStationIndex
            ' is 3, this offset is 9, and the loop reaches stations at indices 10, 11 and 12.
            Dim nextStationRuntimeIndex As Integer = (controllerReference.ProgramsList(0).Runtimes.Count - 1)
            For index = 1 To newStationIndex
                curStn = controllerReference.StationList.Item(index + nextStationRuntimeIndex)
                ControllerBase.AddStationRuntimes(controllerReference.Site.System, controllerReference, curStn)
            Next

            ' Repopulates the control so it shows the new stations.
            Populate()


        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the user commits a new type. Choosing the current type does nothing. ACC and ACC
    ''' decoder are converted here after a Yes/No prompt. For ICC, PROC and SRC a Yes raises
    ''' ModifyController, and no refresh or ControllerSettingsDataChanged is raised from here. A No
    ''' restores the previous combo text.
    ''' </summary>
    Private Sub HandleCboType(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboType.SelectionChangeCommitted

        Dim newStr As String
        Dim curStationCount As Integer
        Dim curAddress As Integer
        Dim newControllerType As ControllerType_e

        Try

            If Controller Is Nothing Then
                Exit Sub
            End If

            ' The prompt text is fetched before the bPopulatingComponent check, so it is read even
            ' when the handler then exits.
            newStr = I18n.GetString("CTLC_DOYOUWA_1341")

            If bPopulatingComponent Then
                Exit Sub
            End If


            If Not (cboType.SelectedItem Is Nothing) Then

                If cboType.SelectedItem.ToString = I18n.GetString("CTLC_ACC_2132") Then

                    ' The address is saved before the type and station changes and written back
                    ' afterwards, so the controller keeps it and the address box shows the same
                    ' value.
                    curAddress = Controller.ControllerAddress
                    newControllerType = ControllerType_e.ACC

                    If Controller.ControllerType <> newControllerType Then

                        If MessageBox.Show(newStr, I18n.GetString("CTLC_MODIFYI_1342"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                            'Change type to ACC
                            Controller.ControllerType = ControllerType_e.ACC

                            'Remove extra decoder stations
                            curStationCount = Controller.StationList.Count - 42
                            ' Trims stations beyond the first 42 from the end; for example, 60
                            ' stations gives 18 removed. The type change stands whatever
                            ' RemoveStations returns.
                            If curStationCount > 0 Then
                                RemoveStations(Controller, CShort(curStationCount), Controller.Site.System)
                            End If

                            'Assign the same address back again
                            Controller.ControllerAddress = curAddress
                            cboAddresses.Text = CStr(curAddress)

                            'Reset all WiresTypes to MVControlWire
                            CType(Controller, ACCController).PMV1LocationType = SensorLocationType.Controller
                            CType(Controller, ACCController).PMV2LocationType = SensorLocationType.Controller
                            CType(Controller, ACCController).FlowMeter.SensorLocation = SensorLocationType.Controller

                            For Each sensor As SensorACC In CType(Controller, ACCController).Sensors
                                If sensor.SensorLocation = SensorLocationType.ADM1 Then
                                    sensor.SensorLocation = SensorLocationType.Controller
                                End If
                            Next
                            ' Refreshes the GUI and then notifies listeners that the settings
                            ' changed.
                            Controller.CallForRefreshGUI()
                            RaiseEvent ControllerSettingsDataChanged()
                        Else
                            ' Declined: the combo goes back to the text captured on MouseDown and
                            ' the controller is not touched.
                            cboType.Text = oldControllerType
                        End If
                    End If


                ElseIf cboType.SelectedItem.ToString = I18n.GetString("CTLC_ACCDECO_1343") Then

                    curAddress = Controller.ControllerAddress
                    newControllerType = ControllerType_e.ACCDecoder

                    If Controller.ControllerType <> newControllerType Then

                        If MessageBox.Show(newStr, I18n.GetString("CTLC_MODIFYI_1342"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                            'Change type to ACC decoder
                            Controller.ControllerType = ControllerType_e.ACCDecoder

                            'Add stations
                            curStationCount = 99 - Controller.StationList.Count

                            ' Fills the station list up to 99; for example, 42 stations gives 57
                            ' added. At 99 or more nothing is added, but the type still changes.
                            If curStationCount > 0 Then
                                AddStations(CType(Controller, ACCController), curStationCount)
                            End If

                            'Assign the same address back again
                            Controller.ControllerAddress = curAddress
                            cboAddresses.Text = CStr(curAddress)
                            Controller.CallForRefreshGUI()
                            RaiseEvent ControllerSettingsDataChanged()
                        Else
                            cboType.Text = oldControllerType
                        End If
                    End If

                ElseIf cboType.SelectedItem.ToString = I18n.GetString("CTLC_ICC_1344") Then
                    ' No address is saved in this branch or the ones below, because the conversion
                    ' happens outside this control.
                    newControllerType = ControllerType_e.ICC
                    If Controller.ControllerType <> newControllerType Then

                        If MessageBox.Show(newStr, I18n.GetString("CTLC_MODIFYI_1342"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' The ICC, PROC and SRC types are not converted in place. The host gets
                            ' the controller and the target type through this event.
                            RaiseEvent ModifyController(Controller, ControllerType_e.ICC)
                        Else
                            cboType.Text = oldControllerType
                        End If

                    End If
                ElseIf cboType.SelectedItem.ToString = I18n.GetString("CTLC_PROC_1345") Then
                    newControllerType = ControllerType_e.PROC
                    If Controller.ControllerType <> newControllerType Then


                        If MessageBox.Show(newStr, I18n.GetString("CTLC_MODIFYI_1342"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            RaiseEvent ModifyController(Controller, ControllerType_e.PROC)
                        Else
                            cboType.Text = oldControllerType
                        End If


                    End If
                ElseIf cboType.SelectedItem.ToString = I18n.GetString("CTLC_SRC_1346") Then
                    newControllerType = ControllerType_e.SRC
                    If Controller.ControllerType <> newControllerType Then


                        If MessageBox.Show(newStr, I18n.GetString("CTLC_MODIFYI_1342"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            RaiseEvent ModifyController(Controller, ControllerType_e.SRC)
                        Else
                            cboType.Text = oldControllerType
                        End If


                    End If
                End If

            Else
                ' With no selection there is nothing to convert.
                Exit Sub
            End If

        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#Region " MouseDown Event "

    ''' <summary>
    ''' Records the selection before the drop-down opens. A change made without a mouse press leaves
    ''' the value from the last press in oldControllerType.
    ''' </summary>
    Private Sub HandleCboType_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cboType.MouseDown

        If cboType.SelectedItem IsNot Nothing Then
            oldControllerType = cboType.SelectedItem.ToString
        End If

    End Sub

#End Region

#Region " HandleBtnAutoCorrectStationCount "

    ''' <summary>
    ''' Applies the correction that commCheckInfo reports for an ACC controller. It changes the
    ''' station count to TrueStationCount or switches between ACC and ACC decoder, then refreshes
    ''' and tells the programming screens. Nothing happens when commCheckInfo is missing or its
    ''' action is NONE.
    ''' </summary>
    Private Sub HandleBtnAutoCorrectStationCount(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoCorrectStationCount.Click

        Dim curStationCount As Integer

        Try

            'Exit if we don't have a controller object
            If Controller Is Nothing Then
                Exit Sub
            End If

            'Exit if we are not dealing with an ACC controller
            If Not (TypeOf Controller Is ACCController) Then
                Exit Sub
            End If

            'Exit if there's no comm check data to correct
            If commCheckInfo Is Nothing Then
                Exit Sub
            End If

            'Exit if we don't have a valid correction action
            If commCheckInfo.CorrectionAction = ControllerCorrectionAction.NONE Then
                Exit Sub
            End If

            Select Case commCheckInfo.CorrectionAction
                Case ControllerCorrectionAction.ChangeStationCount
                    ' Adds or removes only the difference. For example, 48 true against 40 in
                    ' software adds 8, and 40 against 48 removes 8. Equal counts change nothing,
                    ' but the refresh below still runs.
                    If commCheckInfo.TrueStationCount > commCheckInfo.SoftwareStationCount Then
                        curStationCount = commCheckInfo.TrueStationCount - commCheckInfo.SoftwareStationCount
                        AddStations(CType(Controller, ACCController), curStationCount)
                    ElseIf commCheckInfo.TrueStationCount < commCheckInfo.SoftwareStationCount Then
                        curStationCount = commCheckInfo.SoftwareStationCount - commCheckInfo.TrueStationCount
                        RemoveStations(Controller, CShort(curStationCount), Controller.Site.System)
                    End If


                Case ControllerCorrectionAction.ACCDecoderToACC
                    'Set type to ACC
                    Controller.ControllerType = ControllerType_e.ACC
                    'Remove extra decoder stations
                    curStationCount = Controller.StationList.Count - commCheckInfo.TrueStationCount
                    If curStationCount > 0 Then
                        RemoveStations(Controller, CShort(curStationCount), Controller.Site.System)
                    End If
                    'Reset all WiresTypes to MVControlWire
                    For Each stn As Sensor In Controller.Sensors
                        If CType(stn, SensorACC).SensorLocation = SensorLocationType.ADM1 Then
                            CType(stn, SensorACC).SensorLocation = SensorLocationType.Controller
                        End If
                    Next

                Case ControllerCorrectionAction.ACCToACCDecoder
                    'Set type to ACC decoder
                    Controller.ControllerType = ControllerType_e.ACCDecoder
                    'Add stations
                    curStationCount = commCheckInfo.TrueStationCount - Controller.StationList.Count
                    If curStationCount > 0 Then
                        AddStations(CType(Controller, ACCController), curStationCount)
                    End If

            End Select

            ' The flag is True only for the duration of the refresh call.
            bUpdatingController = True

            Controller.CallForRefreshGUI()

            bUpdatingController = False
            ' The programming screens show the new station count.
            RaiseEvent RefreshProgrammingScreen()

        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Sub

#End Region


#Region " Refresh Key Lists "

    ''' <summary>
    ''' Rebuilds the ET source combo. Index 0 is always the "not assigned" entry, followed by every
    ''' ET-connected controller of every site in the system, listed by GetControllerFullName. It
    ''' then selects the current source by that same name. It also enables the send-ET-sensor button
    ''' only when this controller is itself an ET source.
    ''' </summary>
    Private Sub RefreshKeyLists()
        Dim sitectrl As SiteBase
        Dim cref As ControllerBase
        Dim itemName As String

        Try

            cboETSource.Items.Clear()

            cboETSource.Items.Add(I18n.GetString("CTLC_NOTASSI_1297"))

            For Each sitectrl In _controller.Site.System.SystemSites
                For Each cref In sitectrl.SiteControllers
                    If cref.IsETConnected Then
                        itemName = GetControllerFullName(cref)
                        cboETSource.Items.Add(itemName)
                    End If
                Next
            Next

            ' A zero ETSourceID selects the "not assigned" entry directly by index.
            If _controller.ETSourceID <> 0 Then
                Dim controllerRef As ControllerBase

                ' The ID is set but the source object is missing, so the "not assigned" entry is
                ' selected by its text instead.
                controllerRef = CType(_controller.ETSource, ControllerBase)
                If controllerRef IsNot Nothing Then
                    itemName = GetControllerFullName(controllerRef)
                    ' Selection works by string, so it depends on this name matching the one added
                    ' in the loop above.
                    cboETSource.SelectedItem = itemName
                Else
                    cboETSource.SelectedItem = I18n.GetString("CTLC_NOTASSI_1297")
                End If
            Else
                cboETSource.SelectedIndex = 0
            End If

            If _controller.IsETSource Then
                tbarBtnSendETSensor.Enabled = True
            Else
                tbarBtnSendETSensor.Enabled = False
            End If

        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

#End Region

#Region " GetControllerFullName "

    ''' <summary>
    ''' Builds "site\controller" from the two FullName values; for example, site "North" and
    ''' controller "C1" give "North\C1". The combo items and GetControllerByName both use this
    ''' format, so they must stay in step.
    ''' </summary>
    Private Function GetControllerFullName(ByVal controllerRef As ControllerBase) As String

        Dim itemName As String

        Try

            itemName = controllerRef.Site.FullName & "\" & controllerRef.FullName

            Return itemName

        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
        End Try

    End Function

#End Region

#Region " GetControllerByName "

    ''' <summary>
    ''' Linear search over every controller of every site that returns the first whose full name
    ''' equals controllerName. Because of Option Compare Text the match ignores case. It returns
    ''' Nothing when no controller matches or an exception occurs.
    ''' </summary>
    Private Function GetControllerByName(ByVal controllerName As String) As ControllerBase
        Dim cref As ControllerBase
        Dim sitectrl As SiteBase
        Dim itemName As String

        Try

            For Each sitectrl In _controller.Site.System.SystemSites
                For Each cref In sitectrl.SiteControllers
                    itemName = GetControllerFullName(cref)
                    If itemName = controllerName Then
                        Return cref
                    End If
                Next
            Next

            Return Nothing

        Catch ex As Exception
            controllerUnexpectedExceptionHandler.HandleException(ex, True)
            Return Nothing
        End Try

    End Function

#End Region

End Class
